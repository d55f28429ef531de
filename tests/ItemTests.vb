''' <summary>Naming, switching and clearing items, the calculator and About.</summary>
Public Class ItemTests

    <Fact>
    Public Sub NamingAnItemRaisesItsFirstLetterAndKeepsItsStatus()
        Using d As New Driver()
            ' EnterName presses Enter, and the tab then shows the name with its first letter
            ' raised.
            d.EnterName("roast")
            Assert.Equal("Roast", d.TabText(0))

            ' One added minute followed by OK starts the countdown, and the tab gains "
            ' (STARTED)".
            d.Tap(d.Form.picMinuteAdd)
            d.Tap(d.Form.picOKTime)
            d.LeaveName("lamb")
            Assert.Equal("Lamb (STARTED)", d.TabText(0))
            Assert.Equal("Lamb (STARTED)", d.Form.TextBox1.Text)

            ' An empty name falls back to "#" and the one-based item number, so index 0 gives
            ' "#1", and the status is kept.
            d.EnterName("")
            Assert.Equal("#1 (STARTED)", d.TabText(0))
        End Using
    End Sub

    <Fact>
    Public Sub PreviousAndNextWrapAndEachItemKeepsItsOwnSettings()
        Using d As New Driver()
            d.EnterName("Rice")
            d.Tap(d.Form.picMinuteAdd)
            ' Choosing ready-at raises a box, answered OK here. The done-by text is kept so the
            ' comparison after switching back proves it was restored.
            d.Tap(d.Form.rbReadyAt, "OK")
            Dim doneBy As String = d.Form.lblReadyAt.Text
            ' From index 0 this menu lands on 4, the last item, so stepping back wraps around.
            d.Tap(d.Form.MenuItem12)
            Assert.Equal(4, d.Form.TabControl1.SelectedIndex)
            Assert.Equal("00:00:00", d.Readout)
            Assert.True(d.Form.rbCountdown.Checked)
            d.EnterName("Soup")
            d.Tap(d.Form.picHourAdd)

            ' From index 4 this menu lands on 0, so stepping forward wraps around too.
            d.Tap(d.Form.MenuItem11)
            Assert.Equal(0, d.Form.TabControl1.SelectedIndex)
            Assert.Equal("Rice", d.Form.TextBox1.Text)
            Assert.Equal("00:01:00", d.Readout)
            Assert.True(d.Form.rbReadyAt.Checked)
            Assert.Equal(doneBy, d.Form.lblReadyAt.Text)

            ' Selecting the tab directly, not through the menu, must also bring back that item's
            ' own name and time.
            d.Form.TabControl1.SelectedIndex = 4
            Assert.Equal("Soup", d.Form.TextBox1.Text)
            Assert.Equal("01:00:00", d.Readout)
        End Using
    End Sub

    <Fact>
    Public Sub ClearingAnItemAsksTwiceAndCancelLeavesItAsItWas()
        Using d As New Driver()
            d.EnterName("Rice")
            d.Tap(d.Form.picMinuteAdd)

            ' The first box confirms the clear and the second asks "Clear text, too?". No on the
            ' first, or Cancel on the second, leaves the name and time unchanged.
            d.Tap(d.Form.MenuItem4, "No")
            d.Tap(d.Form.MenuItem4, "Yes", "Cancel")
            Assert.Equal("Rice", d.TabText(0))
            Assert.Equal("00:01:00", d.Readout)

            ' Yes then No clears the time but keeps the name.
            d.Tap(d.Form.MenuItem4, "Yes", "No")
            Assert.Equal("Clear text, too?", d.Boxes.Last)
            Assert.Equal("Rice", d.TabText(0))
            Assert.Equal("00:00:00", d.Readout)

            d.Tap(d.Form.picMinuteAdd)
            ' Yes twice clears both, and the name returns to "#1".
            d.Tap(d.Form.MenuItem4, "Yes", "Yes")
            Assert.Equal("#1", d.TabText(0))
            Assert.Equal("00:00:00", d.Readout)
        End Using
    End Sub

    <Fact>
    Public Sub ClearingAllItemsClearsEveryItemOnlyOnYes()
        Using d As New Driver()
            d.EnterName("Rice")
            d.Tap(d.Form.MenuItem11)
            d.EnterName("Soup")
            d.Tap(d.Form.picMinuteAdd)

            d.Tap(d.Form.MenuItem6, "No")
            Assert.Equal("Soup", d.TabText(1))
            Assert.Equal("00:01:00", d.Readout)

            ' After Yes twice every name is reset and the first item is selected. Moving to the
            ' second item then checks that its minute was cleared as well.
            d.Tap(d.Form.MenuItem6, "Yes", "Yes")
            Assert.Equal({"#1", "#2"}, {d.TabText(0), d.TabText(1)})
            Assert.Equal(0, d.Form.TabControl1.SelectedIndex)
            d.Tap(d.Form.MenuItem11)
            Assert.Equal("00:00:00", d.Readout)
        End Using
    End Sub

    <Fact>
    Public Sub CalculatorWorksOutTheDurationInLbAndKgAndSetsIt()
        Using d As New Driver()
            d.Tap(d.Form.MenuItem16)
            Assert.True(d.Form.pCalculate.Visible)
            ' 3 lb 8 oz at 20 min/lb is 60 + 10 = 70 minutes, shown as 01:10.
            d.Form.nudLb.Value = 3
            d.Form.nudOz.Value = 8
            d.Form.nudMinPerUnit.Value = 20
            Assert.Equal("01:10", d.Form.lblComputedDuration.Text)

            ' The tap switches to Kg, where the ounce box holds tenths, so its maximum drops to 9.
            d.Tap(d.Form.chkLB)
            Assert.Equal("Kg", d.Form.chkLB.Text)
            Assert.Equal(9D, d.Form.nudOz.Maximum)
            ' 1.5 kg at 40 min/kg is 60 minutes, shown as 01:00.
            d.Form.nudLb.Value = 1
            d.Form.nudOz.Value = 5
            d.Form.nudMinPerUnit.Value = 40
            Assert.Equal("01:00", d.Form.lblComputedDuration.Text)

            ' Applying copies the hh:mm result to the current item with zero seconds and hides the
            ' panel.
            d.Form.Button1.PerformClick()
            Assert.False(d.Form.pCalculate.Visible)
            Assert.Equal("01:00:00", d.Readout)

            d.Tap(d.Form.MenuItem16)
            ' Reset restores 0, 0 and 30, giving 00:00. Closing with Button2 applies nothing, so
            ' the readout stays at 01:00:00.
            d.Form.Button3.PerformClick()
            Assert.Equal({0D, 0D, 30D}, {d.Form.nudLb.Value, d.Form.nudOz.Value, d.Form.nudMinPerUnit.Value})
            Assert.Equal("00:00", d.Form.lblComputedDuration.Text)
            d.Form.Button2.PerformClick()
            Assert.False(d.Form.pCalculate.Visible)
            Assert.Equal("01:00:00", d.Readout)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsNameVersionAndCopyright()
        Using d As New Driver()
            d.Tap(d.Form.MenuItem2, "OK")
            Assert.StartsWith("Pocket Kitchen Timer, V1.1.2 Demo", d.Boxes.Last)
            Assert.Contains("Copyright (c) 2003", d.Boxes.Last)
        End Using
    End Sub

End Class
