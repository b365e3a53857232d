''' <summary>
''' Melde.Sys Pro Applet
''' </summary>
Public Class MeldeSysProApplet
    Inherits BatchXpert_Management_Console.Core.ManagementAppletBase

End Class
