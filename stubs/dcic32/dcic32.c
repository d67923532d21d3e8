/* Stand-in for DCIC32.DLL, the card reader's Windows driver, which cannot be had here.
   It holds only the calls that CLASS1 makes, and works on a card image: a file of 1024 bytes,
   the SLE4428's memory, named by the environment variable DCIC32_CARD (no file: no card).
   Byte 1021 is the password error counter (one set bit per try left), bytes 1022-1023 the password.
   A read-only image is a card whose memory cannot be written.
   Built with gcc to a shared object named DCIC32.DLL, which Mono loads for the Declares. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define CARD_SIZE 1024
#define COUNTER 1021
#define PASSWORD 1022

static int handle;   /* the open handle; 0 while no port is open */
static int checked;  /* a password check passed, until IC_Down */
static unsigned char card[CARD_SIZE];

static int is_open(int icdev)
{
    return handle > 0 && icdev == handle;
}

static int load_card(void)
{
    const char *path = getenv("DCIC32_CARD");
    FILE *f = path ? fopen(path, "rb") : NULL;
    size_t n = 0;
    if (f) {
        n = fread(card, 1, CARD_SIZE, f);
        fclose(f);
    }
    return n == CARD_SIZE;
}

/* 1 if the image was written, 0 if it is read-only or cannot be written. */
static int save_card(void)
{
    const char *path = getenv("DCIC32_CARD");
    struct stat st;
    FILE *f;
    int ok;
    if (stat(path, &st) != 0 || !(st.st_mode & S_IWUSR) || !(f = fopen(path, "r+b")))
        return 0;
    ok = fwrite(card, 1, CARD_SIZE, f) == CARD_SIZE;
    return fclose(f) == 0 && ok;
}

static int tries_left(void)
{
    int n = 0, bits = card[COUNTER];
    for (; bits; bits >>= 1)
        n += bits & 1;
    return n;
}

/* Four hex characters as the 2-byte password, or -1. */
static long parse_password(const char *text)
{
    char *end;
    long value;
    if (text == NULL || strlen(text) != 4)
        return -1;
    value = strtol(text, &end, 16);
    return *end == '\0' ? value : -1;
}

int IC_InitComm(short port)
{
    if (port < 0)
        return -1;
    handle = port + 1;
    return handle;
}

short IC_Status(int icdev)
{
    if (!is_open(icdev))
        return -1;
    return load_card() ? 0 : 1;
}

short IC_InitType(int icdev, short type)
{
    if (!is_open(icdev) || type != 4)
        return -1;
    return 0;
}

short IC_ReadCount_SLE4428(int icdev)
{
    if (IC_Status(icdev) != 0)
        return -1;
    return tries_left();
}

short IC_CheckPass_4428hex(int icdev, char *password)
{
    long value = parse_password(password);
    if (IC_Status(icdev) != 0 || value < 0 || tries_left() == 0)
        return -1;
    if (value == (card[PASSWORD] << 8 | card[PASSWORD + 1])) {
        card[COUNTER] = 0xFF;
        checked = 1;
        save_card();
        return 0;
    }
    card[COUNTER] &= card[COUNTER] - 1; /* one try fewer */
    save_card();
    return -2;
}

short IC_ChangePass_4428hex(int icdev, char *password)
{
    long value = parse_password(password);
    if (!checked || IC_Status(icdev) != 0 || value < 0)
        return -1;
    card[PASSWORD] = value >> 8;
    card[PASSWORD + 1] = value & 0xFF;
    return save_card() ? 0 : -1;
}

short IC_Down(int icdev)
{
    if (!is_open(icdev))
        return -1;
    checked = 0;
    return 0;
}

/* Writes 2*len upper-case hex characters into the caller's buffer, with no terminator. */
short IC_Read_Hex(int icdev, short offset, short len, char *buffer)
{
    static const char digits[] = "0123456789ABCDEF";
    int i;
    if (IC_Status(icdev) != 0 || offset < 0 || len < 0 || offset + len > CARD_SIZE)
        return -1;
    for (i = 0; i < len; i++) {
        buffer[2 * i] = digits[card[offset + i] >> 4];
        buffer[2 * i + 1] = digits[card[offset + i] & 0x0F];
    }
    return 0;
}
