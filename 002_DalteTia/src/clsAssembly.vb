''' <summary>
''' Calls a method by name, through reflection, on a class in EldaVia.dll. The class is looked up
''' case-insensitively under DalteTia.WebService.DynamicWebCalling and created with its
''' parameterless constructor. The method receives the string arguments. Any failure returns
''' Nothing.
''' </summary>
Public Class clsAssembly
    Public Shared Function InvodeLocalWebMethod(ClassName As String,
                                           ByVal MethodName As String,
                                           ByVal args() As String) As Object
        Try

            Dim curAss As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom("EldaVia.dll")

            Dim t As Type = curAss.GetType("DalteTia.WebService.DynamicWebCalling" & "." & ClassName, True, True)
            Dim c As Object = Activator.CreateInstance(t)
            Dim method As System.Reflection.MethodInfo = t.GetMethod(MethodName)
            Return method.Invoke(c, args)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
