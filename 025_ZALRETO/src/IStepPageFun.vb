' Declares delegate shapes that take an SID, user name and password to obtain a database access
' object or test a connection, plus a contract for a step page's load, open, finish and close
' cycle.
Imports System

Public Delegate Function GetDBAccess(ByVal strSID As String, ByVal strUser As String, ByVal strPwd As String) As Object
Public Delegate Function TestDBConn(ByVal strSID As String, ByVal strUser As String, ByVal strPwd As String) As Boolean
Public Interface IStepPageFun
    Function IsProcessLoad() As Boolean
    Function OpenForm(ByVal args() As Object) As Boolean
    Function FinishForm() As Object()
    Function CloseForm() As Boolean
End Interface
