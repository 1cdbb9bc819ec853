' Drives an ID card reader through Syn_IDCardRead.dll and fills an IDCardInfo from the structure
' the DLL returns, with SynCardServiceImpl exposing it as an IIDCardService. OpenPort scans for a
' port whose security module answers, confirms it by reading the module ID, and stores the port in
' the Shared iPort. ReadCard reuses that port, opening it and always closing it within a single
' call. Errors come back as text from OpenPort and as False from ReadCard. The service maps these
' into LastError and runs the open, read, close sequence in ReadIDCardInfoExt.
Imports System.IO
Imports System.Drawing

Public Class SynCardReader

    ''' <summary>
    ''' Unlike termb.dll, the code treats a return value of 0 from these functions as success.
    ''' </summary>
    Private Declare Ansi Function Syn_GetCOMBaud Lib "Syn_IDCardRead.dll" (ByVal iComID As Integer, ByRef puiBaud As UInt32) As Integer
    Private Declare Ansi Function Syn_SetCOMBaud Lib "Syn_IDCardRead.dll" (ByVal iComID As Integer, ByVal uiCurrBaud As UInt32, ByVal uiSetBaud As UInt32) As Integer

    Private Declare Ansi Function Syn_OpenPort Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer) As Integer
    Private Declare Ansi Function Syn_ClosePort Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer) As Integer
    Private Declare Ansi Function Syn_GetSAMStatus Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer, ByVal iIfOpen As Integer) As Integer
    Private Declare Ansi Function Syn_ResetSAM Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer, ByVal iIfOpen As Integer) As Integer
    Private Declare Ansi Function Syn_GetSAMID Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer, ByRef pucSAMID As Byte, ByVal iIfOpen As Integer) As Integer
    Private Declare Ansi Function Syn_GetSAMIDToStr Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer, ByRef pcSAMID As Byte, ByVal iIfOpen As Integer) As Integer

    Private Declare Ansi Function Syn_StartFindIDCard Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer, ByRef pucManaInfo As Byte, ByVal iIfOpen As Integer) As Integer
    Private Declare Ansi Function Syn_SelectIDCard Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer, ByRef pucManaMsg As Byte, ByVal iIfOpen As Integer) As Integer
    Private Declare Ansi Function Syn_ReadMsg Lib "Syn_IDCardRead.dll" (ByVal iPortID As Integer, ByVal iIfOpen As Integer, ByRef pIDCardData As IDCardData) As Integer

    ''' <summary>
    ''' The DLL fills this fixed ANSI layout with Pack 1, so each field's byte size and order must
    ''' match the native structure exactly or every later field shifts.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, CharSet:=Runtime.InteropServices.CharSet.Ansi)> Private Structure IDCardData
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=32)> Dim Name As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=4)> Dim Sex As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=6)> Dim Nation As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=18)> Dim Born As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=72)> Dim Address As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=38)> Dim IDCardNo As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=32)> Dim GrantDept As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=18)> Dim UserLifeBegin As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=18)> Dim UserLifeEnd As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=38)> Dim reserved As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=255)> Dim PhotoFileName As String
    End Structure

    Private Declare Ansi Function Syn_SendSound Lib "Syn_IDCardRead.dll" (ByVal iCmdNo As Integer) As Integer

    Private Declare Ansi Sub Syn_DelPhotoFile Lib "Syn_IDCardRead.dll" ()

    ''' <summary>
    ''' Shared port chosen by OpenPort and used by ReadCard and ClosePort. If no port answers, the
    ''' scan leaves it at 17.
    ''' </summary>
    Private Shared iPort As Integer = 0

    ''' <summary>
    ''' Returns an empty string on success, otherwise an error text. Each port is opened, checked
    ''' for security-module status 0 and closed again, so no port stays open after the scan.
    ''' </summary>
    Public Shared Function OpenPort() As String
        iPort = 1001
        Do
            If Syn_OpenPort(iPort) = 0 Then
                If Syn_GetSAMStatus(iPort, 0) = 0 Then
                    Syn_ClosePort(iPort)
                    Return GetSAMID()
                End If
            End If

            Syn_ClosePort(iPort)
            iPort = iPort + 1
        Loop While iPort <= 1016

        ' The 1 to 16 range is scanned only when 1001 to 1016 has no working reader.
        iPort = 1
        Do
            If Syn_OpenPort(iPort) = 0 Then
                If Syn_GetSAMStatus(iPort, 0) = 0 Then
                    Syn_ClosePort(iPort)
                    Return GetSAMID()
                End If
            End If

            Syn_ClosePort(iPort)
            iPort = iPort + 1
        Loop While iPort <= 16

        Return "没有连接读卡器"
    End Function


    ''' <summary>
    ''' Reopens iPort and reads the security-module ID into a 128-byte buffer that is discarded.
    ''' Only the return code decides success, which makes this a second check that the chosen port
    ''' works.
    ''' </summary>
    Private Shared Function GetSAMID() As String
        Dim s(0 To 127) As Byte
        If iPort = 0 Then Return "没有连接读卡器"
        If Syn_OpenPort(iPort) <> 0 Then Return "打开端口错误"
        Dim iRet As Integer = Syn_GetSAMIDToStr(iPort, s(0), 0)
        Syn_ClosePort(iPort)
        If iRet = 0 Then
            Return String.Empty
        End If
        Return "获得安全模块ID错误"
    End Function
    ''' <summary>
    ''' Returns True whatever Syn_ClosePort reports, so CloseDevice only fails if this changes.
    ''' </summary>
    Public Shared Function ClosePort() As Boolean
        Syn_ClosePort(iPort)
        Return True
    End Function


    ''' <summary>
    ''' Opens the port chosen by OpenPort, reads one card and closes the port in the Finally block,
    ''' so the port is never left open. A Nothing info is replaced with a new instance, and any
    ''' exception becomes False.
    ''' </summary>
    Public Shared Function ReadCard(ByRef info As IDCardInfo) As Boolean
        Try
            Dim puiCHMsgLen(0 To 3) As Byte
            Dim penCardType(0 To 7) As Byte
            Dim IDCard As New IDCardData
            Dim iretc As Integer

            If info Is Nothing Then
                info = New IDCardInfo

            End If

            '释放图片资源
            If info.PhotoOfImage IsNot Nothing Then
                ' Disposing the previous photo lets a reused IDCardInfo free its old bitmap before
                ' it is overwritten.
                info.PhotoOfImage.Dispose()
                info.PhotoOfImage = Nothing

            End If

            Dim FileInputStream As System.IO.FileStream
            iretc = Syn_OpenPort(iPort)
            If iretc = 0 Then
                ' The results of the status, find and select calls are overwritten. Only
                ' Syn_ReadMsg decides whether the card data is used.
                iretc = Syn_GetSAMStatus(iPort, 0)
                iretc = Syn_StartFindIDCard(iPort, puiCHMsgLen(0), 0)
                iretc = Syn_SelectIDCard(iPort, penCardType(0), 0)
                If Syn_ReadMsg(iPort, 0, IDCard) = 0 Then

                    info.Name = IDCard.Name.Trim
                    info.Gender = IDCard.Sex.Trim
                    info.Folk = IDCard.Nation.Trim
                    info.BirthDay = IDCard.Born.Trim
                    info.Address = IDCard.Address.Trim
                    info.Code = IDCard.IDCardNo.Trim
                    info.Agency = IDCard.GrantDept.Trim
                    info.ExpireStart = IDCard.UserLifeBegin.Trim
                    info.ExpireEnd = IDCard.UserLifeEnd.Trim
                    info.PhotoPath = IDCard.PhotoFileName.Trim

                    ' A Bitmap made from a stream needs that stream kept open, so the image is
                    ' copied into a new Bitmap before the file is closed.
                    FileInputStream = File.Open(IDCard.PhotoFileName, FileMode.Open)
                    Try
                        Using tmpImage As Image = Bitmap.FromStream(FileInputStream)
                            info.PhotoOfImage = New Bitmap(tmpImage)
                        End Using
                    Finally
                        '关闭文件
                        FileInputStream.Close()
                    End Try

                    Dim fiImage As New FileInfo(IDCard.PhotoFileName)

                    If fiImage.Exists Then
                        Dim dr As System.IO.BinaryReader = New System.IO.BinaryReader(fiImage.OpenRead())

                        info.PhotoOfByte = dr.ReadBytes(fiImage.Length)
                        ' ReadBytes may return fewer bytes than asked for. ReDim Preserve pads or
                        ' trims the array to the file's length.
                        ReDim Preserve info.PhotoOfByte(fiImage.Length - 1)
                        dr.Close()
                    End If

                    Return True
                End If
            End If

            Return False
        Catch ex As Exception
            Return False
        Finally
            ' This runs on every path, including success and exceptions.
            Syn_ClosePort(iPort)
        End Try

    End Function

End Class

''' <summary>
''' Wraps the shared SynCardReader as an IIDCardService. OpenPort's text result becomes LastError.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class SynCardServiceImpl
        Implements IIDCardService

        Private m_sLastError As LogModule.YWMessage

        Public ReadOnly Property LastError() As LogModule.YWMessage Implements IIDCardService.LastError
            Get
                Return m_sLastError
            End Get
        End Property


    ''' <summary>
    ''' A failed read closes the port but leaves LastError unchanged. ReadCard keeps no error text.
    ''' </summary>
    Public Function ReadIDCardInfo(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfo
        If Not SynCardReader.ReadCard(info) Then
            Me.CloseDevice()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 读取身份证信息
    ''' </summary>
    Public Function ReadIDCardInfoExt(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfoExt
        Dim iFlag As Boolean
        '打开设备
        iFlag = Me.OpenDevice()
        If Not iFlag Then
            Return False
        End If

        '读取
        iFlag = Me.ReadIDCardInfo(info)
        ' ReadIDCardInfo has already closed the port, so the close runs again here. That is
        ' harmless, since ReadCard also closes in its Finally block.
        If Not iFlag Then
            '读取敬爱的同时准备关闭. ReadIDCardInfo内会关闭
            Me.CloseDevice()
            Return False
        End If

        iFlag = Me.CloseDevice()
        If Not iFlag Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 先打开设备
    ''' </summary>
    Public Function OpenDevice() As Boolean Implements IIDCardService.OpenDevice
        Dim iError As String
        iError = SynCardReader.OpenPort()
        ' Any non-empty text from OpenPort, including 没有连接读卡器, counts as failure and becomes the
        ' LastError message.
        If Not String.IsNullOrEmpty(iError) Then
            m_sLastError.Type = LogModule.消息类型.错误
            m_sLastError.Message = iError
            Return False
        End If

        Return True
    End Function

    Public Function CloseDevice() As Boolean Implements IIDCardService.CloseDevice
        ' SynCardReader.ClosePort returns True in all cases, so this method's result follows that.
        If Not SynCardReader.ClosePort() Then
            m_sLastError.Type = LogModule.消息类型.错误
            m_sLastError.Message = "设备关闭失败."
            Return False
        End If

        Return True
    End Function

End Class
