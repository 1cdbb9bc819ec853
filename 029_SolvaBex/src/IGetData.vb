''' <summary>
''' What CellOperation reads report data through (DataAccess.MyDataAccess): the library's caller hands in an
''' implementation over its own database.
''' </summary>
Public Interface IGetData
    ''' <summary>One table a SQL statement, in order.</summary>
    Function GetDataFromDB(ByVal strSQLs() As String) As DataSet
    ReadOnly Property LastError() As YWMessage
End Interface
