' Keeps a single process-wide IGetData instance that callers assign and read through MyDataAccess.
Imports ZALRETO

Public Module DataAccess
    Private m_iGetData As IGetData
    Public Property MyDataAccess() As IGetData
        Get
            Return m_iGetData
        End Get
        Set(ByVal value As IGetData)
            m_iGetData = value
        End Set
    End Property
End Module
