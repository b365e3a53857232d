' Fills TreeView with one node per PLC from the batch configuration, each holding four fixed
' category nodes for actuators, digital inputs, analog inputs and counters.
Imports SeldaRio.BatchXpert.DataBase

Public Class ControlModulesConfigView

    Public Sub RefreshData()
        Dim cfg As New BatchConfig
        Dim rd As New BatchConfigReader(cfg)


        ' Nodes are appended without clearing first, so each call adds another full set.
        For Each curPLC In rd.GetPLCs
            Dim node As TreeNode = TreeView.Nodes.Add(curPLC.Name)

            Dim subnode As TreeNode = node.Nodes.Add("Actuators")
            For Each curDo In curPLC.GetActuators
                ' The leaf's Tag holds the configuration object itself, so code reading a selected
                ' node gets it without a lookup by name.
                subnode.Nodes.Add(curDo.Name).Tag = curDo
            Next

            subnode = node.Nodes.Add("Digital Inputs")
            For Each curDi In curPLC.GetDigitalInputs
                subnode.Nodes.Add(curDi.Name).Tag = curDi
            Next

            subnode = node.Nodes.Add("Analog Inputs")
            For Each curAi In curPLC.GetAnalogInputs
                subnode.Nodes.Add(curAi.Name).Tag = curAi
            Next

            subnode = node.Nodes.Add("Counters")
            For Each curCnt In curPLC.GetCounters
                subnode.Nodes.Add(curCnt.Name).Tag = curCnt
            Next
        Next
    End Sub


End Class
