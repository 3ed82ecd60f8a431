Imports System.Reflection
Imports System.Windows.Forms
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace DialogTests

    ''' <summary>
    ''' The power wiring type asked before an E形 system's automatic power wiring, and an ice
    ''' thermal storage unit placed from the equipment tree and edited in its Property dialog.
    ''' </summary>
    Partial Public Class DialogTests

        ''' <summary>
        ''' Tool ▸ Auto wiring in power-supply mode on an E形 system (PA-P140E) asks the wiring type;
        ''' 4-wire (one supply) feeds the indoor units from the outdoor unit's three-phase wire.
        ''' </summary>
        <Fact>
        Public Sub AutoPowerWiringOfAnEFormSystemTakesTheChosenType()
            Dim ts As TubingSystem = _host.NewDocument().ActiveSystem
            _host.AddOutdoorUnit(ts, 32, 300, 700)
            _host.AddIndoorUnit(ts, 5, 300, 300)
            _host.AddIndoorUnit(ts, 5, 500, 300)
            _host.AfterEdit()
            _host.MainWindow.viewPowerSupplyMenuItem.PerformClick()
            WhenShown(Of PowerSupplyWiringTypeSelectDialog)(
                Sub(dialog)
                    DirectCast(Control(dialog, "over80meterRadioButton"), RadioButton).PerformClick()
                    DirectCast(Control(dialog, "fourWireRadioButton"), RadioButton).Checked = True
                    DirectCast(Control(dialog, "okButton"), Button).PerformClick()
                End Sub)
            _host.CallMainWindow("toolAutoTubingMenuItem_Click", Nothing, EventArgs.Empty)

            Assert.Equal(PowerSupplyWiringTypeKeys.電源配線4線式, ts.PowerSupplyWiringType)
            ' One supply at the outdoor unit, whose three-phase wire runs on to the indoor units.
            Assert.Equal(1, ts.PowerSwitches.Count)
            Dim feed As PowerWire = Nothing
            For Each w As PowerWire In ts.PowerWires
                If w.PWInItems.Contains(ts.OutdoorUnits.ItemAt(0)) Then feed = w
            Next
            Assert.NotNull(feed)
            Assert.Equal(PowerWireTypeKeys.三相, feed.Type)
        End Sub

        ''' <summary>
        ''' Beside a PA-P280UX the equipment tree offers the ice storage unit; placed with a click, its
        ''' Property dialog's OK keeps the model it was placed with.
        ''' </summary>
        <Fact>
        Public Sub IceUnitPlacedFromTheTreeKeepsItsModelThroughProperty()
            Dim ts As TubingSystem = _host.NewDocument().ActiveSystem
            _host.AddOutdoorUnit(ts, 1, 300, 700)
            _host.AfterEdit()
            _host.CallMainWindow("RefreshComponentTreeView")
            Dim node As TreeNode = FindNode(Of FixedIceThermalStorageUnit)(_host.MainWindow.equipmentTreeView.Nodes)
            Assert.NotNull(node)
            _host.CallMainWindow("equipmentTreeView_NodeMouseClick", Nothing, New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
            Click(ts.SdoPage, New SdoPoint(700, 700))
            Assert.Equal(1, ts.IceThermalStorageUnits.Count)
            Dim ice As IceThermalStorageUnit = ts.IceThermalStorageUnits.ItemAt(0)

            WhenShown(Of IceThermalStorageUnitProperty)(
                Sub(dialog) DirectCast(Control(dialog, "okButton"), Button).PerformClick())
            _host.MainWindow.SdoWrapper.ShowProperty(ice.Shape)
            Assert.Same(node.Tag, ice.Master)
        End Sub

        Private Shared Function FindNode(Of T)(ByVal nodes As TreeNodeCollection) As TreeNode
            For Each n As TreeNode In nodes
                If TypeOf n.Tag Is T Then Return n
                Dim found As TreeNode = FindNode(Of T)(n.Nodes)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>A left click on the page at a world point, as the drawing canvas receives it.</summary>
        Private Shared Sub Click(ByVal page As SdoPage, ByVal world As SdoPoint)
            Dim p As Drawing.Point = page.ScreenGraphics.GetDevicePoint(world)
            For Each m As String In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
                Dim button As MouseButtons = If(m = "OnMouseMove", MouseButtons.None, MouseButtons.Left)
                GetType(System.Windows.Forms.Control).GetMethod(m, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(page.WindowClient, New Object() {New MouseEventArgs(button, 1, p.X, p.Y, 0)})
            Next
        End Sub

    End Class

End Namespace
