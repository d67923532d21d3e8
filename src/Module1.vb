''' <summary>
''' Declares functions exported by DCIC32.DLL so .NET code can call them, grouped by card family
''' under the existing headings, plus one shared Integer field. IC_InitComm takes a Short port and
''' returns an Integer. That is the same type as the icdev argument every other function here takes
''' first, so its result can be passed to all of them. Each other function returns Short. As Module
''' members they are Shared and usable anywhere in the project without qualification, and the DLL is
''' only loaded on the first call, so a missing file shows up then as a DllNotFoundException.
''' </summary>
Module Module1
    ''' <summary>
    ''' Public field visible to all code in the project. It is an Integer like every icdev parameter
    ''' below, so it can hold the value IC_InitComm returns and be handed to each other function.
    ''' </summary>
    Public JZN_icdev As Integer
    Public Declare Function IC_InitComm Lib "DCIC32.DLL" (ByVal Port As Short) As Integer
    Public Declare Function IC_ExitComm Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    Public Declare Function IC_Down Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    Public Declare Function IC_Pushout Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    Public Declare Function IC_InitType Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal TypeNo As Short) As Short
    Public Declare Function IC_Status Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    '/*24C系列卡*/
    Public Declare Function IC_Erase Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal l As Short) As Short
    ''' <summary>
    ''' A ByVal String in a Declare is marshalled as a writable ANSI buffer of the string's current
    ''' length, and the native text is copied back into it. Size the string before the call, for
    ''' example with Space, to hold everything the call returns.
    ''' </summary>
    Public Declare Function IC_Read Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal l As Short, ByRef Databuffer As String) As Short
    ''' <summary>
    ''' Databuffer is ByVal here, while the plain IC_Read takes it ByRef, so the summary above on
    ''' sizing a ByVal buffer applies to this call.
    ''' </summary>
    Public Declare Function IC_Read_Hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal l As Short, ByVal Databuffer As String) As Short
    ''' <summary>
    ''' fdata is ByRef, so the DLL receives the address of a 4-byte Single and whatever it stores
    ''' there is what the caller sees afterwards. IC_Read_Int works the same way with a 32-bit
    ''' Integer, while IC_Write_Float and IC_Write_Int pass the value itself.
    ''' </summary>
    Public Declare Function IC_Read_Float Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByRef fdata As Single) As Short
    Public Declare Function IC_Read_Int Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByRef fdata As Integer) As Short
    ''' <summary>
    ''' offset and length are Short. With Option Strict Off and VB's default overflow checks, an
    ''' Integer argument above 32767, such as 40000, throws an OverflowException before the DLL is
    ''' entered. The same holds for every Short parameter in this module.
    ''' </summary>
    Public Declare Function IC_Write Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal length As Short, ByRef Databuffer As String) As Short
    Public Declare Function IC_Write_Hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal length As Short, ByRef Databuffer As String) As Short
    Public Declare Function IC_Write_Float Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal fdata As Single) As Short
    Public Declare Function IC_Write_Int Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal fdata As Integer) As Short
    Public Declare Function IC_ReadProtection Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal l As Short, ByRef ProtBuffer As String) As Short
    Public Declare Function IC_WriteProtection Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal l As Short, ByRef ProtBuffer As String) As Short
    '/*4442系列卡*/
    Public Declare Function IC_ReadCount_SLE4442 Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    ''' <summary>
    ''' The hex-suffixed twin IC_CheckPass_4442hex has an identical signature, so the compiler
    ''' cannot catch a call to the wrong one; only the entry point name differs.
    ''' </summary>
    Public Declare Function IC_CheckPass_SLE4442 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_CheckPass_4442hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_ChangePass_SLE4442 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_ChangePass_4442hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_ReadWithProtection Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal l As Short, ByRef ProtBuffer As String) As Short
    ''' <summary>
    ''' Unlike IC_ReadWithProtection, this takes no buffer: only the handle, an offset and a length
    ''' are passed.
    ''' </summary>
    Public Declare Function IC_WriteWithProtection Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal l As Short) As Short
    '/*4428系列卡*/
    Public Declare Function IC_ReadCount_SLE4428 Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    Public Declare Function IC_CheckPass_SLE4428 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_ChangePass_SLE4428 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    ''' <summary>
    ''' These two 4428 hex variants take Password ByVal, whereas every other password function in
    ''' this module takes it ByRef, so the ByVal buffer rule in the summary above applies to them.
    ''' </summary>
    Public Declare Function IC_CheckPass_4428hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Password As String) As Short
    Public Declare Function IC_ChangePass_4428hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Password As String) As Short
    '/*4442,4418卡函数*/
    Public Declare Function IC_Write24 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal length As Short, ByRef Databuffer As String) As Short
    Public Declare Function IC_Write24_Hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal length As Short, ByRef Databuffer As String) As Short
    Public Declare Function IC_Write64 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal length As Short, ByRef Databuffer As String) As Short
    Public Declare Function IC_Write64_Hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal offset As Short, ByVal length As Short, ByRef Databuffer As String) As Short
    '/*1.02卡函数*/
    Public Declare Function IC_CheckPass_102 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_ChangePass_102 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_CheckPass_102hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_ChangePass_102hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByRef Password As String) As Short
    Public Declare Function IC_ReadCount_102 Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    ''' <summary>
    ''' The AZ variants add a Short Zone argument ahead of the password, which the plain
    ''' IC_CheckPass_102 and IC_ChangePass_102 do not have.
    ''' </summary>
    Public Declare Function IC_CheckAZPass_102 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Zone As Short, ByRef Password As String) As Short
    Public Declare Function IC_ChangeAZPass_102 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Zone As Short, ByRef Password As String) As Short
    Public Declare Function IC_CheckAZPass_102hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Zone As Short, ByRef Password As String) As Short
    Public Declare Function IC_ChangeAZPass_102hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Zone As Short, ByRef Password As String) As Short
    ''' <summary>
    ''' Same offset and length pair as IC_Erase, with a Zone argument placed before them.
    ''' </summary>
    Public Declare Function IC_Erase_102 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Zone As Short, ByVal offset As Short, ByVal l As Short) As Short
    Public Declare Function IC_Fuse_102 Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    Public Declare Function IC_RValue Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    Public Declare Function IC_DEValue Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal num As Short) As Short
    '/*1604卡函数*/
    Public Declare Function IC_CheckPass_1604 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Area As Short, ByRef Password As String) As Short
    Public Declare Function IC_ChangePass_1604 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Area As Short, ByRef Password As String) As Short
    Public Declare Function IC_CheckPass_1604hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Area As Short, ByRef Password As String) As Short
    Public Declare Function IC_ChangePass_1604hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Area As Short, ByRef Password As String) As Short
    Public Declare Function IC_ReadCount_1604 Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal Area As Short) As Short
    Public Declare Function IC_Fuse_1604 Lib "DCIC32.DLL" (ByVal icdev As Integer) As Short
    '/*1608 ST1410卡函数*/
    Public Declare Function IC_DirectRead Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal page As Short, ByVal offset As Short, ByVal bytes As Short, ByRef buff As String) As Short
    ''' <summary>
    ''' The 1608 and ST1410 group locates data by three Shorts (page, offset and byte count) rather
    ''' than the single offset used by the earlier groups. buff is ByRef in each of them.
    ''' </summary>
    Public Declare Function IC_DirectWrite Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal page As Short, ByVal offset As Short, ByVal bytes As Short, ByRef buff As String) As Short
    Public Declare Function IC_WriteByBuffer Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal page As Short, ByVal offset As Short, ByVal bytes As Short, ByRef buff As String) As Short
    Public Declare Function IC_DirectRead_Hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal page As Short, ByVal offset As Short, ByVal bytes As Short, ByRef buff As String) As Short
    Public Declare Function IC_DirectWrite_Hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal page As Short, ByVal offset As Short, ByVal bytes As Short, ByRef buff As String) As Short
    Public Declare Function IC_WriteByBuffer_Hex Lib "DCIC32.DLL" (ByVal icdev As Integer, ByVal page As Short, ByVal offset As Short, ByVal bytes As Short, ByRef buff As String) As Short
End Module
