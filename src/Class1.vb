' Reads an identifier from an SLE4428 memory card through reader functions imported from Module1.
' InitComm opens the port and stores the handle in the shared JZN_icdev, which Card_Read then
' uses, so InitComm must run first. Card_Read validates the card (status, type, counter,
' password), reads 14 bytes as hex and powers the card down. It then decodes the first seven bytes
' as text. icDev_ChgPwd records whether validation had to rewrite the card password.
Imports VELTAVEX.Module1
Imports System.IO
Imports System.Text

Public Class CLASS1
    Public Shared icDev_ChgPwd As Boolean

    Public Shared Function InitComm(ByVal port As Integer) As Integer
        JZN_icdev = IC_InitComm(CShort(port))
        Return JZN_icdev
    End Function
   
    ''' <summary>
    ''' Shows a message and returns False at the first failing step. If the first password check
    ''' fails, it tries a second password, writes the first one onto the card, powers down and calls
    ''' itself to confirm the result.
    ''' </summary>
    Private Shared Function VeltaVex_Valid(ByVal icdev As Integer) As Boolean
        Dim res As Short

        res = IC_Status(icdev)
        If res < 0 Then
            MsgBox("读卡器没有准备好" & icdev, vbInformation, "星河应用")
            Return False
        End If
        If res = 1 Then
            MsgBox("没有插卡", vbInformation, "星河应用")
            Return False
        End If
        res = IC_InitType(icdev, 4)
        If res <> 0 Then
            MsgBox("卡类型不对")
            Return False
        End If
        System.Windows.Forms.Application.DoEvents()
        res = IC_ReadCount_SLE4428(icdev)
        If res < 0 Then
            MsgBox("计数器错误")
            Return False
        End If
        System.Windows.Forms.Application.DoEvents()
        res = IC_CheckPass_4428hex(icdev, "ED72")
        If res >= 0 Then
            icDev_ChgPwd = False
        Else
            icDev_ChgPwd = True
            System.Windows.Forms.Application.DoEvents()
            res = IC_CheckPass_4428hex(icdev, "FFFF")
            If res < 0 Then
                MsgBox("密码错误，该卡已坏！", vbInformation, "星河应用")
                Return False
            End If
            System.Windows.Forms.Application.DoEvents()
            res = IC_ChangePass_4428hex(icdev, "ED72")
            If res < 0 Then
                MsgBox("IC_ChangePass_4428hex Error!")
                Return False
            End If
            System.Windows.Forms.Application.DoEvents()
            res = IC_Down(icdev)
            If res < 0 Then
                MsgBox("IC_Down Error!")
                Return False
            End If
            ' The whole check runs again from the start, so the rewritten password is verified
            ' after IC_Down; that check clears icDev_ChgPwd, so it is set again once it passes.
            If VeltaVex_Valid(icdev) = False Then
                Return False
            End If
            icDev_ChgPwd = True
            Return True
        End If
        System.Windows.Forms.Application.DoEvents()
        Return True
    End Function
    Public Shared Function Card_Read(ByRef lsh As String) As Boolean
        Dim bHead As String
        Dim result As Short
        Dim i As Short
        Dim data_hex As String
        Dim data_ic() As Byte

        If VeltaVex_Valid(JZN_icdev) = False Then
            Return False
        End If


        ' The buffer is preallocated to 28 characters because IC_Read_Hex writes two hex digits
        ' for each of the 14 bytes, starting at card address 32.
        data_hex = New String(" ", 28)
        result = IC_Read_Hex(JZN_icdev, 32, 14, data_hex)

        If result <> 0 Then
            MsgBox("读卡错误")
            Return False
        End If
        ' For example, 28 hex characters give indices 0 to 13, and a pair such as "4A" becomes the
        ' byte 74.
        ReDim data_ic(Len(data_hex) / 2 - 1)
        For i = 0 To Len(data_hex) / 2 - 1
            data_ic(i) = CByte(Val("&H" & Mid(data_hex, i * 2 + 1, 2)))
        Next
        System.Windows.Forms.Application.DoEvents()
        result = IC_Down(JZN_icdev)
        If result < 0 Then
            MsgBox("IC_Down Error!")
            Return False
        End If

        ' Start positions are 1-based, so bytes 0 to 6 go to lsh and bytes 7 to 13 go to bHead,
        ' which is not returned.
        lsh = GetByteToString(data_ic, 1, 7)
        bHead = GetByteToString(data_ic, 8, 7)
        System.Windows.Forms.Application.DoEvents()
        Return True

    End Function
    Private Shared Function BytesToString(ByVal byteSrc() As Byte) As String
        Dim stream As New MemoryStream(byteSrc)
        ' Encoding.Default is the machine's code page, so multibyte text decodes differently
        ' depending on the locale.
        Dim sr As New StreamReader(stream, Encoding.Default)
        Return sr.ReadToEnd()
    End Function
    ''' <summary>
    ''' Copies len bytes from a 1-based start position. For example, start 8 with len 7 copies
    ''' indices 7 to 13, and the result is decoded and trimmed of spaces.
    ''' </summary>
    Private Shared Function GetByteToString(ByVal bytesrc() As Byte, ByVal start As Integer, ByVal len As Integer) As String
        Dim by(len - 1) As Byte
        Dim i, j As Integer

        j = 0
        For i = start - 1 To start - 1 + len - 1
            by(j) = bytesrc(i)
            j = j + 1
        Next
        Return Trim(BytesToString(by))
    End Function
End Class
