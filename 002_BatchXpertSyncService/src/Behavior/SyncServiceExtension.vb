' Wraps a SyncService or a SyncServerHost as an extension of a WCF service host, so code holding
' the host can fetch the object from its Extensions collection, for example with Find(Of
' SyncServiceExtension). Both classes only hold a read-only reference given at construction.
' Attach and Detach do nothing when the extension is added to or removed from the host.
Imports System.ServiceModel
Imports System.ServiceModel.Dispatcher
Imports SeldaRio.Logging
Imports BatchXpert_SyncService.BXSync

Namespace Behavior
	Friend NotInheritable Class SyncServiceExtension
		Implements IExtension(Of ServiceHostBase)

		''' <summary>
		''' Set once in the constructor and never changed. It is Nothing if Nothing was passed.
		''' </summary>
		Private ReadOnly _SyncService As SyncService = Nothing
		Public ReadOnly Property SyncService As SyncService
			Get
				Return _SyncService
			End Get
		End Property

		Sub New(SyncService As SyncService)
			_SyncService = SyncService
		End Sub

		Public Sub Attach(owner As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.IExtension(Of System.ServiceModel.ServiceHostBase).Attach

		End Sub

		Public Sub Detach(owner As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.IExtension(Of System.ServiceModel.ServiceHostBase).Detach

		End Sub
	End Class

	Friend NotInheritable Class SyncServerHostExtension
        Implements IExtension(Of ServiceHostBase)

        Private ReadOnly _SyncServerHost As SyncServerHost = Nothing
        Public ReadOnly Property SyncServerHost As SyncServerHost
            Get
                Return _SyncServerHost
            End Get
        End Property
        Sub New(SyncServerHost As SyncServerHost)
            _SyncServerHost = SyncServerHost
        End Sub

        Public Sub Attach(owner As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.IExtension(Of System.ServiceModel.ServiceHostBase).Attach

        End Sub

        Public Sub Detach(owner As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.IExtension(Of System.ServiceModel.ServiceHostBase).Detach

        End Sub
    End Class
End Namespace
