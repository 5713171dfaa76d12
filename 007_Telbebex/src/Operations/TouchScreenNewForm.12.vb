' Sets the label showing the unique sale number according to the fiscal printer's connection state
' and the sale's contents, and declares the private helper types the touch screen form uses. These
' include sort and font-size records, a per-session settings structure, and enums for grid layout
' rows, menu actions, combinable screen modes and stored payment methods.
Imports System.Drawing.Drawing2D



Imports WiaInterop
Imports Newtonsoft.Json


Imports Telbebex.CommonLibrary
Imports Telbebex.Setup
Imports Telbebex.Main
Imports Telbebex.Controls
Imports Telbebex.Reports
Imports Telbebex.OpenInvoices
Imports Telbebex.Preciz

Namespace Operations

Partial Public Class TouchScreenNewForm
    Inherits OperationsForm

#Region "Fields"

    ''' <summary>The Windows message of a typed character, passed on to the lot form.</summary>
    Private Const WM_CHAR As Integer = &H102

#End Region


#Region "PingCheck Region:"

    ''' <summary>
    ''' Re-entry guard for PingECR. It is set on entry and cleared on exit, so an overlapping call
    ''' returns without touching the label.
    ''' </summary>
    Private isPingRunning As Boolean

    ''' <summary>
    ''' Picks one of three label states. The label shows an error when either the sale number is
    ''' invalid or the printer is disconnected. It is hidden for an empty sale with a valid number.
    ''' Otherwise it shows the number.
    ''' </summary>
    Private Sub PingECR()
        If isPingRunning Then
            Return
        End If
        isPingRunning = True

        ' Read before the checks so the final branch can show it unchanged.
        Dim usnText = GetUSNLabelText()

        Dim IsUSNValid = Regulation18.IsValidUniqueSerialNumber(m_UniqueSaleNumber)

        ' The error text is drawn red and bold, but it is only visible when Regulation 18 is
        ' enabled in the operation config.
        If Not IsUSNValid OrElse Not FPPrint.IsConnected Then
            lblUSNTS.ForeColor = Color.Red
            lblUSNTS.Text = Resources.Dictionary.GetResource("strNoECRConnection")
            lblUSNTS.Font = New Font(lblUSNTS.Font, FontStyle.Bold)
            lblUSNTS.Visible = m_Operation.Config.isRegulation18

        ElseIf dgView.Rows.Count = 1 AndAlso String.IsNullOrEmpty(dgView.Item("Name", 0).Value) AndAlso
               IsUSNValid Then
            lblUSNTS.Visible = False
        Else
            lblUSNTS.Text = usnText
            ' Resets the red error colour back to the normal text colour by copying it from the
            ' mode label.
            lblUSNTS.ForeColor = lblMode.ForeColor
            lblUSNTS.Visible = m_Operation.Config.isRegulation18
        End If
        isPingRunning = False
    End Sub

#End Region

#Region "Types"

    Private Class Sort
        Public Field As String
        Public Text As String
        Public Direction As TSort
    End Class

    Private Structure FontSize
        Public Small As Double
        Public Medium As Double
        Public Large As Double
    End Structure

    Protected Delegate Sub LogAdvancedDataDelegate(message As String)

    Private Structure Settings
        Public ObjectID As Integer
        Public PartnerID As Integer
        Public OldPartnerID As Integer
        Public PrintAction As Configuration.TStandartPrint
        Public IsVeryUsed As Boolean
        Public IsAvailable As Boolean
        Public IsGroupSimilarItems As Boolean
        Public IsCode As Boolean
        Public IsPrice As Boolean
        Public IsImage As Boolean
        Public IsSound As Boolean
        Public IsDeleteRow As Boolean
        Public IsDiscount As Boolean
        Public IsStoreQuantity As Boolean
    End Structure

    Private Enum TCommonRow As Integer
        lblTSTotal = 0
        lblTotalPaid = 1
        lblRemainingAmount = 2
        lblUser = 3
        tbPassword = 4
    End Enum

    Private Enum TMenuAction As Integer
        SaveSuspended = -2
        ClearOperation = -3
    End Enum

    ''' <summary>
    ''' Each value is a distinct power of two, so modes combine with Or. For example, Payment Or
    ''' Note gives 2 + 64 = 66, and And with a single flag tests for it.
    ''' </summary>
    <Flags>
    Private Enum TMode As Integer
        None = 0
        Operation = 1
        Payment = 2
        Lot = 4
        Settings = 8
        Partner = 16
        User = 32
        Note = 64
        Authorization = 128
    End Enum

    ''' <summary>
    ''' paymenttypes.PaymentMethod as stored, the TPaymentType value plus one; other is the value of
    ''' no method, which the advance, suspend and clear rows of the payments menu carry.
    ''' </summary>
    Private Enum PaymentMethod As Integer
        ''' <summary>
        ''' The offset of one keeps the stored value one above the TPaymentType member of the same
        ''' name.
        ''' </summary>
        other = Common.CommonModule.TPaymentType.None + 1
        cash = Common.CommonModule.TPaymentType.Cash + 1
        card = Common.CommonModule.TPaymentType.Card + 1
    End Enum

    ''' <summary>
    ''' Named indices for the form's layout rows, one for each panel and one for the grid.
    ''' </summary>
    Private Enum TRow As Integer
        pnlTop = 0
        pnlPayments = 1
        pnlCommon = 2
        dgView = 3
        pnlNote = 4
        pnlOKCancel = 5
        pnlNumPad = 6
    End Enum

    Private Enum TSort As Integer
        ASC = 0
        DESC = 1
    End Enum

#End Region

End Class

End Namespace
