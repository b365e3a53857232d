' Gives the whole project one shared access point to the login manager singleton.
Imports SeldaRio.BatchXpert.User.Login

Public Module Globals
    Public ReadOnly Property LoginManager() As LoginManager
        Get
            Return SeldaRio.BatchXpert.User.Login.LoginManager.Instance
        End Get
    End Property

End Module
