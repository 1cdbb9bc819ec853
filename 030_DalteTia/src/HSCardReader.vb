' Reads an identity card through the native CVRSDK functions. OpenPort searches for a reader, and
' ReadCardInfo authenticates the card, reads it, and copies the decoded text fields and the photo
' bytes into an IDCardInfo. All state is kept in shared fields, so the class holds one reader
' state and one last-read card per process. OpenPort must succeed before ReadCardInfo is called,
' because the shared message that OpenPort sets is what ReadCardInfo checks. Information and
' ConvertToByte fill CardMessage and PIC, and ReadCardInfo then copies those values out.
Imports System.Runtime.InteropServices
Imports System.IO

Public Class HSCardReader


#Region "  --------------------------函数列表-----------------------"

    ''' <summary>
    ''' Holds the decoded card text between Information and ReadCardInfo. Values are assigned as
    ''' managed strings, so the ByValTStr sizes do not shorten what is stored here.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, size:=16)> _
    Public Structure IDCARD_ALL
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30)> Public name As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=3)> Public sex As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=4)> Public people As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Public birthday As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=70)> Public address As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=36)> Public number As String
        ''' <summary>
        ''' Information stores the issuing department text in this field, and ReadCardInfo copies it
        ''' to info.Agency.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=30)> Public signdate As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Public validtermOfStart As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Public validtermOfEnd As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=16)> Public SMid As String
    End Structure


#End Region


    ' -----开include CVRSDK.dll --必须-------
#Region "开 include CVRSDK.dll --必须"

    ''' <summary>
    ''' Shared card record that Information writes and ReadCardInfo reads; each new read overwrites
    ''' it.
    ''' </summary>
    Private Shared CardMessage As IDCARD_ALL
    Private Shared iResult As Boolean
    ''' <summary>
    ''' Photo bytes loaded by ConvertToByte; ReadCardInfo passes this same array to
    ''' info.PhotoOfByte.
    ''' </summary>
    Private Shared PIC() As Byte
#End Region


    '--------打开串口（USB）＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
#Region "--------打开串口（USB）----------"
    Private Shared iRetUsb As Integer = 0
    Private Shared iRetCom As Integer = 0
    ''' <summary>
    ''' OpenPort sets this to a non-empty success text or to an empty string. ReadCardInfo refuses
    ''' to read while it is empty, so it records whether the last OpenPort found a device.
    ''' </summary>
    Private Shared iMessage As String = String.Empty
    ''' <summary>
    ''' Callers test the returned string for emptiness rather than getting a Boolean: the success
    ''' text means a port opened, and an empty string means none did.
    ''' </summary>
    Public Shared Function OpenPort() As String
        Dim iPort As Integer
        Dim iIfOpen As Boolean
        '从1001到1016搜索可用的USB口 
        iPort = 1001
        Do While iPort <= 1016
            iRetUsb = CVRSDK.CVR_InitComm(iPort)
            iIfOpen = System.Convert.ToBoolean(iRetUsb = 1)
            If iIfOpen = True Then
                Exit Do
            End If
            iPort = iPort + 1
        Loop
        '从COM1到COM4搜索可用的串口 
        iIfOpen = System.Convert.ToBoolean(iRetUsb <> 1)
        If iIfOpen = True Then
            iRetCom = CVRSDK.CVR_InitComm(iPort)
            iPort = 1
            Do While iPort <= 4
                iRetCom = CVRSDK.CVR_InitComm(iPort)
                iIfOpen = System.Convert.ToBoolean(iRetCom = 1)
                '端口已经打开
                If iIfOpen = True Then
                    Exit Do
                End If
                iPort = iPort + 1
            Loop
        End If
        ' The device counts as opened if either scan got a return of 1 from CVR_InitComm.
        Dim burl As Boolean = System.Convert.ToBoolean(iRetUsb = 1 Or iRetCom = 1)
        If burl = True Then
            iMessage = "打开设备成功"
        Else
            iMessage = String.Empty
        End If
        Return iMessage

    End Function

#End Region

#Region "查询个人信息*****************所有的..."

    ''' <summary>
    ''' info is ByRef, so a Nothing argument is replaced with a new IDCardInfo that the caller gets
    ''' back. The method returns True only when a device was opened, the card authenticated with 1
    ''' and the content read returned 1; any other outcome returns False and leaves info unfilled.
    ''' </summary>
    Public Shared Function ReadCardInfo(ByRef info As IDCardInfo) As Boolean
        If info Is Nothing Then
            info = New IDCardInfo
        End If
        Dim path As String
        Dim iRet As Integer = 0

        Dim iFlag As Integer = 0

        path = System.Environment.CurrentDirectory
        If String.IsNullOrEmpty(iMessage) Then Return False
        '设备初始化好后，寻找身份证卡 
        iRet = CVRSDK.CVR_Authenticate()

        If iRet = 1 Then
            '身份证卡片找到   开始读卡信息 
            iFlag = CVRSDK.CVR_Read_Content(4)
            If iFlag = 1 Then
                ' The photo is read from zp.bmp in the application base directory, not from the
                ' current directory held in path.
                Dim picPath As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "zp.bmp")

                ' This must run after the content read succeeds, because it pulls each field from
                ' the SDK into CardMessage.
                Information()


                info.Name = CardMessage.name
                info.Gender = CardMessage.sex
                info.Folk = CardMessage.people
                info.BirthDay = CardMessage.birthday
                info.Code = CardMessage.number
                info.Address = CardMessage.address
                info.Agency = CardMessage.signdate
                info.ExpireStart = CardMessage.validtermOfStart
                info.ExpireEnd = CardMessage.validtermOfEnd
                ' If the photo file cannot be read, the exception leaves this method instead of
                ' producing a False result.
                ConvertToByte(picPath)
                info.PhotoOfByte = PIC
                info.PhotoPath = picPath

                Return True
            Else
                '读卡信息失败
                Return False
            End If
        Else
            '找寻卡失败 
            Return False
        End If


    End Function


    ''' <summary>
    ''' Fills CardMessage field by field. Each SDK getter writes into the first element of a byte
    ''' buffer, the bytes are decoded as GB2312, null padding is removed and the text is trimmed.
    ''' The buffers are larger than the lengths passed, so their unused zero tails are stripped by
    ''' the Replace.
    ''' </summary>
    Private Shared Sub Information()
        Dim name() As Byte = New Byte(29) {}
        Dim number() As Byte = New Byte(39) {}
        Dim people() As Byte = New Byte(29) {}
        Dim validtermOfStart() As Byte = New Byte(29) {}
        Dim BIRTHDAY() As Byte = New Byte(29) {}
        Dim ADDRESS() As Byte = New Byte(70) {}
        Dim validtermOfEnd() As Byte = New Byte(29) {}
        Dim office() As Byte = New Byte(29) {}
        Dim Sex() As Byte = New Byte(29) {}
        Dim Id_SMID() As Byte = New Byte(29) {}
        ' The length is set again before every getter, for example 36 for the ID code and 3 for
        ' sex.
        Dim iMSG_LEN As Integer = 30

        CVRSDK.GetPeopleName(name(0), iMSG_LEN)
        CardMessage.name = System.Text.Encoding.GetEncoding("GB2312").GetString(name).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 36
        CVRSDK.GetPeopleIDCode(number(0), iMSG_LEN)
        CardMessage.number = System.Text.Encoding.GetEncoding("GB2312").GetString(number).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 10
        CVRSDK.GetPeopleNation(people(0), iMSG_LEN)
        CardMessage.people = System.Text.Encoding.GetEncoding("GB2312").GetString(people).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 16
        CVRSDK.GetStartDate(validtermOfStart(0), iMSG_LEN)
        CardMessage.validtermOfStart = System.Text.Encoding.GetEncoding("GB2312").GetString(validtermOfStart).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 16
        CVRSDK.GetPeopleBirthday(BIRTHDAY(0), iMSG_LEN)
        CardMessage.birthday = System.Text.Encoding.GetEncoding("GB2312").GetString(BIRTHDAY).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 70
        CVRSDK.GetPeopleAddress(ADDRESS(0), iMSG_LEN)
        CardMessage.address = System.Text.Encoding.GetEncoding("GB2312").GetString(ADDRESS).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 16
        CVRSDK.GetEndDate(validtermOfEnd(0), iMSG_LEN)
        CardMessage.validtermOfEnd = System.Text.Encoding.GetEncoding("GB2312").GetString(validtermOfEnd).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 30
        CVRSDK.GetDepartment(office(0), iMSG_LEN)
        CardMessage.signdate = System.Text.Encoding.GetEncoding("GB2312").GetString(office).Replace(vbNullChar, "").Trim()

        iMSG_LEN = 3
        CVRSDK.GetPeopleSex(Sex(0), iMSG_LEN)
        CardMessage.sex = System.Text.Encoding.GetEncoding("GB2312").GetString(Sex).Replace(vbNullChar, "").Trim()

        ' This getter takes no length argument. SMid is filled here, but ReadCardInfo does not
        ' copy it out.
        CVRSDK.CVR_GetSAMID(Id_SMID(0))
        CardMessage.SMid = System.Text.Encoding.GetEncoding("GB2312").GetString(Id_SMID).Replace(vbNullChar, "").Trim()

    End Sub

#End Region

#Region "//用户照片转Byte[]"
    ''' <summary>
    ''' Reads the whole file into PIC with one ReadBytes call sized by the stream length, opening
    ''' the file for reading only.
    ''' </summary>
    Private Shared Sub ConvertToByte(ByVal strFileName As String)
        Dim mstream As New MemoryStream()
        Dim stream As New FileStream(strFileName, FileMode.OpenOrCreate, FileAccess.Read)
        Dim br As New BinaryReader(stream)
        PIC = br.ReadBytes(CInt(stream.Length))
        br.Close()
        stream.Close()
        stream.Dispose()
    End Sub
#End Region

End Class
