' Dialog for adding a payment type, or editing one when built with an ID. The combo is filled in
' the constructor, and Load then selects an entry and, in edit mode, loads the name and method
' through PaymentTypes. Save validates the name and then calls Update or Save, using the combo
' index directly as the TPaymentType value.
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Data

Namespace Operations

    Public Class PaymentTypesEditForm

        ''' <summary>
        ''' Checked in Load and on save to choose between edit and add.
        ''' </summary>
        Private paymentTypeID As Integer = -1 ' -1 = Add ; > -1 Update
        Private objPaymentTypes As PaymentTypes

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database)
            InitializeComponent()
            objPaymentTypes = New PaymentTypes(dbApp, dbRepl)
            FillPaymentTypes()
        End Sub

        ''' <summary>
        ''' Chains to the first constructor, so the combo is filled before the ID is set; Load reads
        ''' the ID later.
        ''' </summary>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal typeID As Integer)
            Me.New(dbApp, dbRepl)
            Me.paymentTypeID = typeID
        End Sub

        Private Sub PaymentTypesEditForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Common.CommonModule.SetHelpKeyword(Me, Dictionary.GetResource("strHelpPaymentTypes"))

            ' Needs the items added by FillPaymentTypes in the constructor; index 0 is the default
            ' method for a new type.
            Me.cmbPaymentType.SelectedIndex = 0
            Me.Text = Dictionary.GetResource("strAddPaymentTypeCaption")

            If paymentTypeID > -1 Then
                Dim pType As PaymentTypeStruct = objPaymentTypes.GetPaymentTypeByID(paymentTypeID)

                Me.Text = Dictionary.GetResource("strEditPaymentTypeCaption")
                tbName.Text = pType.Name
                ' The stored method, already reduced by one, is used as the index, so this only
                ' works while the combo order matches the enum numbering.
                cmbPaymentType.SelectedIndex = pType.PaymentMethod
            End If
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            Dim msgText As String = String.Empty
            ' The dialog stops only when validation fails with a message; that message is shown
            ' and the name box is focused.
            If Not ValidateData(msgText) Then
                If msgText <> String.Empty Then
                    MIMessageBox.Show(msgText, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    tbName.Focus()
                    Exit Sub
                End If
            End If

            If paymentTypeID > -1 Then
                objPaymentTypes.Update(paymentTypeID, tbName.Text, CType(cmbPaymentType.SelectedIndex, Common.CommonModule.TPaymentType))
            Else
                ' Save returns False when the identity limit is reached, and the message shown
                ' here is the only sign of that.
                If objPaymentTypes.Save(tbName.Text, CType(cmbPaymentType.SelectedIndex, Common.CommonModule.TPaymentType)) = False Then
                    MIMessageBox.Show(Dictionary.GetResource("strBigPaymentIDInReplication"), _
                              Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                End If
            End If
            ' Set on every path that reaches this point, including a refused insert.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End Sub

        ''' <summary>
        ''' The order of these items must follow the TPaymentType numbering, because both save and
        ''' load convert directly between the combo index and the enum value.
        ''' </summary>
        Private Sub FillPaymentTypes()
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidCash"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidBank"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidPOS"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidVoucher"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidElectronicPoints"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidOther1"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidOther2"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidOther3"))
            cmbPaymentType.Items.Add(Dictionary.GetResource("strPaidOther4"))
        End Sub

        Private Function ValidateData(ByRef msgText As String) As Boolean
            If Me.tbName.Text.Trim = String.Empty Then
                msgText = Dictionary.GetResource("strBlankNameError")
                Return False
            End If

            ' Passing -1 in add mode makes the check cover all rows; in edit mode the row being
            ' edited is left out.
            If objPaymentTypes.PaymentTypeExists(paymentTypeID, Me.tbName.Text.Trim) Then
                msgText = Dictionary.GetResource("strNameExistsError")
                Return False
            End If

            Return True
        End Function

    End Class

End Namespace
