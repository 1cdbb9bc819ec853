''' <summary>
''' Holds process-wide values in Shared members, so every caller reads and writes the same copy.
''' These are the staff id and name, the system and application names, a comments table and the
''' Excel export settings.
''' </summary>
Public Class sharedParasLib
    Public Shared StaffID As Integer
    Public Shared StaffName As String
    Public Shared SysName As String
    Public Shared AppName As String

    Private Shared m_dtDgCommentsTable As DataTable

    Public Shared Property TbCommentsTable() As DataTable
        Set(ByVal value As DataTable)
            m_dtDgCommentsTable = value
        End Set
        Get
            Return m_dtDgCommentsTable
        End Get
    End Property

    ''' <summary>
    ''' Export is off and export logging is on until a caller changes them.
    ''' </summary>
    Private Shared m_bIsCanExpXls As Boolean = False
    Public Shared Property IsCanExpXls() As Boolean
        Set(ByVal value As Boolean)
            m_bIsCanExpXls = value
        End Set
        Get
            Return m_bIsCanExpXls
        End Get
    End Property

    Private Shared m_bIsWriteExpXlsLog As Boolean = True
    Public Shared Property IsWriteExpXlsLog() As Boolean
        Set(ByVal value As Boolean)
            m_bIsWriteExpXlsLog = value
        End Set
        Get
            Return m_bIsWriteExpXlsLog
        End Get
    End Property

    Public Delegate Function WriteLogWhenExpXls(ByVal strSysName As String, ByVal strAppName As String, ByVal iRYID As Integer, _
                                                ByVal strRYXM As String, ByVal strKJName As String, ByVal bytes() As Byte) As Boolean
    ''' <summary>
    ''' Nothing until assigned; invoking it while Nothing throws NullReferenceException, so callers
    ''' check it first.
    ''' </summary>
    Public Shared WriteLogWhenExpXlsFun As WriteLogWhenExpXls = Nothing

End Class
