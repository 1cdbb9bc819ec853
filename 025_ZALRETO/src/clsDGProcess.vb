Imports DalteTia

''' <summary>
''' Its only member is Shared, so callers use it without creating an instance.
''' </summary>
Public Class clsDGProcess
    Public Shared Function SetStyleDS(ByRef ds As DataSet, ByVal strFilter As String, ByVal strCols() As String, ByVal strVals() As String) As Boolean

    End Function
End Class
