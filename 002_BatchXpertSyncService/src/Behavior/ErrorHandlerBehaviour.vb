Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel.Channels

Namespace Behavior
	''' <summary>
	''' Service behaviour that registers one IErrorHandler on every channel dispatcher, so all
	''' endpoints share the same handler.
	''' </summary>
	Friend NotInheritable Class ErrorHandlerBehaviour
		Inherits Attribute
		Implements IServiceBehavior

		Private ReadOnly _ErrorHandler As IErrorHandler

		Sub New(ErrorHandler As IErrorHandler)
			_ErrorHandler = ErrorHandler
		End Sub

		Public Sub AddBindingParameters(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase, endpoints As System.Collections.ObjectModel.Collection(Of System.ServiceModel.Description.ServiceEndpoint), bindingParameters As System.ServiceModel.Channels.BindingParameterCollection) Implements System.ServiceModel.Description.IServiceBehavior.AddBindingParameters

        End Sub
		Public Sub ApplyDispatchBehavior(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.Description.IServiceBehavior.ApplyDispatchBehavior
			For Each channelDispatcher As ChannelDispatcher In serviceHostBase.ChannelDispatchers
				channelDispatcher.ErrorHandlers.Add(_ErrorHandler)
			Next
		End Sub

		Public Sub Validate(serviceDescription As System.ServiceModel.Description.ServiceDescription, serviceHostBase As System.ServiceModel.ServiceHostBase) Implements System.ServiceModel.Description.IServiceBehavior.Validate

		End Sub
	End Class

    Public Class ExToFaultErrorHandler
        Implements IErrorHandler
        ''' <summary>
        ''' Returning True marks every error as handled, so WCF does not abort the session or
        ''' instance context because of it.
        ''' </summary>
        Public Function HandleError([error] As System.Exception) As Boolean Implements System.ServiceModel.Dispatcher.IErrorHandler.HandleError
            Return True
        End Function

        ''' <summary>
        ''' Errors already raised as FaultException, including FaultException(Of T), leave fault
        ''' untouched and reach the client as built.
        ''' </summary>
        Public Sub ProvideFault([error] As System.Exception, version As System.ServiceModel.Channels.MessageVersion, ByRef fault As System.ServiceModel.Channels.Message) Implements System.ServiceModel.Dispatcher.IErrorHandler.ProvideFault
            'If the error is not a FaultException, make a FaultException from the original exception 
            ' and create a FaultMessage from that FaultException.
            If Not TypeOf [error] Is FaultException Then
                ' Only the message is carried over. The new Exception has no stack trace or inner
                ' exception, and the same message becomes the fault reason. The detail is an ExceptionDetail, which
                ' Mono's clients can read (a serialized System.Exception they cannot).
                Dim FaultException = New FaultException(Of ExceptionDetail)(New ExceptionDetail(New Exception([error].Message)), [error].Message)
                Dim MessageFault As MessageFault = FaultException.CreateMessageFault
                fault = Channels.Message.CreateMessage(version, MessageFault, "*")
            End If
        End Sub
    End Class

	
End Namespace
