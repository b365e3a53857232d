''' <summary>
''' Names of field-bus stations as the batch configuration knows them. ModulesViewDialog creates one but reads
''' nothing from it yet, so it has no members.
''' </summary>
Public Class BatchXpertFieldbusNameLoader

End Class
