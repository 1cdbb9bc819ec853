''' <summary>
''' The CVR reader functions of CVRSDK.dll (vendor DLL, 32-bit Windows only) that HSCardReader
''' calls. Text comes back GB2312-encoded in the caller's byte buffer; 1 means success.
''' </summary>
Public Class CVRSDK
    ''' <summary>
    ''' Declare binds each function by name to an export of CVRSDK.dll. Every call goes straight to
    ''' native code, so a missing DLL or entry point shows up only when the function is first
    ''' called.
    ''' </summary>
    Public Declare Function CVR_InitComm Lib "CVRSDK.dll" (ByVal Port As Integer) As Integer
    Public Declare Function CVR_Authenticate Lib "CVRSDK.dll" () As Integer
    Public Declare Function CVR_Read_Content Lib "CVRSDK.dll" (ByVal Active As Integer) As Integer
    Public Declare Function CVR_CloseComm Lib "CVRSDK.dll" () As Integer
    ''' <summary>
    ''' A ByRef Byte passes the address of a single byte. The caller passes the first element of its
    ''' buffer array, so the DLL writes the whole text into that buffer.
    ''' </summary>
    Public Declare Function CVR_GetSAMID Lib "CVRSDK.dll" (ByRef strTmp As Byte) As Integer
    ''' <summary>
    ''' strLen is also ByRef, so the DLL can write a value back into the caller's variable. The same
    ''' pattern repeats for each getter below.
    ''' </summary>
    Public Declare Function GetPeopleName Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleIDCode Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleNation Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleSex Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleBirthday Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleAddress Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetDepartment Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetStartDate Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetEndDate Lib "CVRSDK.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
End Class
