''' <summary>
''' frmMWDel for the delivery market watches: MWDCConfig.xml and the Mkt Watch (Delivery) tool
''' menu.
''' </summary>
Public Class frmMWDCDel
    Inherits frmMWDel

    Public Sub New()
        MyBase.New()
        Me.Name = "frmMWDCDel"
        Me.Text = "Delete Market Watch (Delivery)"
    End Sub

    ''' <summary>
    ''' Reads the delivery settings afresh on each call and drops the entries that the base
    ''' IsFixedMW rejects, as the futures list does.
    ''' </summary>
    Protected Overrides Function GetMWNames() As List(Of String)
        Dim MWDCObj As New MarketWatchDCSettings

        GetMWNames = New List(Of String)
        MWDCObj.ReadSettings()
        For Each tmpMW As MWDCClass In MWDCObj.MWDCDet
            If Not IsFixedMW(tmpMW.Name, tmpMW.IS_DEFAULT) Then GetMWNames.Add(tmpMW.Name)
        Next
    End Function

    Protected Overrides Sub DeleteMW(ByVal MWName As String)
        Dim MWDCObj As New MarketWatchDCSettings
        Dim tmpMW As New MWDCClass

        tmpMW.Name = MWName
        ' Only the name is filled in on the MWDCClass passed to DeleElement.
        MWDCObj.DeleElement(tmpMW)
    End Sub

    Protected Overrides ReadOnly Property MWMenu() As ToolStripDropDownButton
        Get
            ' btnConfirm_Click removes deleted names from this button's drop-down and never
            ' touches its last four items.
            Return Start.ToolStripDropDownButtonDC
        End Get
    End Property
End Class
