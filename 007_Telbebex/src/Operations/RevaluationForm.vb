Imports Telbebex.Common.CommonModule

Namespace Operations

    ''' <summary>
    ''' Asks what a price revaluation changes (Revaluation.RevaluatePricesInDatabase, OperationsForm.Revaluate): the
    ''' price to set, the price it is worked out from, how, and by what value.
    ''' </summary>
    Public Class RevaluationForm
        Inherits Form

        ''' <summary>
        ''' DropDownList lets the user pick only listed items. The selected text is therefore a
        ''' price column passed in, or a TRevaluation name.
        ''' </summary>
        Private ReadOnly cmbTargetPrice As New ComboBox With {.Name = "cmbTargetPrice", .DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
        Private ReadOnly cmbSourcePrice As New ComboBox With {.Name = "cmbSourcePrice", .DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
        Private ReadOnly cmbRevaluation As New ComboBox With {.Name = "cmbRevaluation", .DropDownStyle = ComboBoxStyle.DropDownList, .Dock = DockStyle.Top}
        ''' <summary>
        ''' Free text, checked only when the dialog closes with OK.
        ''' </summary>
        Private ReadOnly tbValue As New TextBox With {.Name = "tbValue", .Dock = DockStyle.Top}

        ''' <param name="prices">The price columns to choose from (goods: PriceIn, PriceOut1...; a document: PriceIn, PriceOut).</param>
        Public Sub New(ByVal prices As String())
            Text = "Revaluation"
            Size = New Size(360, 250)
            StartPosition = FormStartPosition.CenterParent
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            cmbTargetPrice.Items.AddRange(prices)
            cmbSourcePrice.Items.AddRange(prices)
            cmbRevaluation.Items.AddRange([Enum].GetNames(GetType(TRevaluation)))
            ' The target defaults to the last price and the source to the first, so {PriceIn,
            ' PriceOut} gives PriceOut from PriceIn. prices must hold at least one entry, because
            ' SelectedIndex 0 on an empty list throws.
            cmbTargetPrice.SelectedIndex = prices.Length - 1
            cmbSourcePrice.SelectedIndex = 0
            ' Selected by the enum name, the same form the items were filled with, so Revaluation
            ' can parse it back.
            cmbRevaluation.SelectedItem = TRevaluation.MarkupPercent.ToString()
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Name = "btnCancel"}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Name = "btnOK"}
            ' With the RightToLeft flow, Cancel (added first) sits at the right edge and OK to its
            ' left.
            buttons.Controls.Add(btnCancel)
            buttons.Controls.Add(btnOK)
            ' Docked to the top in reverse: each field under its caption.
            For Each field As Control In New Control() {tbValue, New Label With {.Text = "Value", .Dock = DockStyle.Top, .Height = 16},
                                                        cmbRevaluation, New Label With {.Text = "Revaluation", .Dock = DockStyle.Top, .Height = 16},
                                                        cmbSourcePrice, New Label With {.Text = "From the price", .Dock = DockStyle.Top, .Height = 16},
                                                        cmbTargetPrice, New Label With {.Text = "Price to set", .Dock = DockStyle.Top, .Height = 16}}
                Controls.Add(field)
            Next
            Controls.Add(buttons)
            ' Enter acts as OK and Esc as Cancel, so both reach OnFormClosing with the matching
            ' DialogResult.
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        ''' <summary>An OK (Enter too) with a value that is no number is answered with a message; the dialog stays open.</summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            ' Closing by Cancel, Esc or the title bar gives a result other than OK, so only OK is
            ' checked. IsNumeric follows the current culture, as the callers' CDbl does.
            If DialogResult = DialogResult.OK AndAlso Not IsNumeric(tbValue.Text) Then
                ' Cancelling the close keeps the dialog open with the entered values, so the user
                ' can correct Value.
                e.Cancel = True
                Global.Telbebex.Controls.MIMessageBox.Show(Resources.Dictionary.GetResource("strNotNumeric", "Value"), Text, Global.Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.OK, Global.Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Warning)
            End If
            ' The base call runs even after e.Cancel is set, so FormClosing handlers see the
            ' cancellation.
            MyBase.OnFormClosing(e)
        End Sub

        Public ReadOnly Property TargetPrice As String
            Get
                Return CStr(cmbTargetPrice.SelectedItem)
            End Get
        End Property

        Public ReadOnly Property SourcePrice As String
            Get
                Return CStr(cmbSourcePrice.SelectedItem)
            End Get
        End Property

        ''' <summary>
        ''' Parses the shown name back into the enum. The list holds only enum names, so Parse finds
        ''' a member whenever an item is selected.
        ''' </summary>
        Public ReadOnly Property Revaluation As TRevaluation
            Get
                Return CType([Enum].Parse(GetType(TRevaluation), CStr(cmbRevaluation.SelectedItem)), TRevaluation)
            End Get
        End Property

        ''' <summary>
        ''' The text as typed; callers convert it themselves.
        ''' </summary>
        Public ReadOnly Property Value As String
            Get
                Return tbValue.Text
            End Get
        End Property

    End Class

End Namespace
