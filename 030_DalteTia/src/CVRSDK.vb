''' <summary>
''' The CVR reader functions of termb.dll (vendor DLL, 32-bit Windows only) that HSCardReader
''' calls. Text comes back GB2312-encoded in the caller's byte buffer; 1 means success.
''' </summary>
Public Class CVRSDK
    Public Declare Function CVR_InitComm Lib "termb.dll" (ByVal Port As Integer) As Integer
    Public Declare Function CVR_Authenticate Lib "termb.dll" () As Integer
    Public Declare Function CVR_Read_Content Lib "termb.dll" (ByVal Active As Integer) As Integer
    Public Declare Function CVR_CloseComm Lib "termb.dll" () As Integer
    Public Declare Function CVR_GetSAMID Lib "termb.dll" (ByRef strTmp As Byte) As Integer
    Public Declare Function GetPeopleName Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleIDCode Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleNation Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleSex Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleBirthday Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetPeopleAddress Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetDepartment Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetStartDate Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
    Public Declare Function GetEndDate Lib "termb.dll" (ByRef strTmp As Byte, ByRef strLen As Integer) As Integer
End Class
