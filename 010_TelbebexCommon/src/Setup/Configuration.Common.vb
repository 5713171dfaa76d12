Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Setup

    ''' <summary>
    ''' The settings and look-ups that answer in the program's own types.
    ''' </summary>
    Partial Public Class Configuration

        ''' <summary>The style of the printed documents.</summary>
        Public Property DocStyle() As TDocStyles
            Get
                Return CType(DbInteger(Key.DocStyle, 0), TDocStyles)
            End Get
            Set(ByVal value As TDocStyles)
                SetDbInteger(Key.DocStyle, CInt(value))
            End Set
        End Property

        ''' <summary>The price group of an object (objects.PriceGroup).</summary>
        Public Function GetLockedObjectPriceGroup(ByVal db As Database, ByVal objectID As Integer) As GoodPriceGroup
            Dim value As Object = db.ExecuteScalar("SELECT PriceGroup FROM objects WHERE ID = ?", objectID)
            If value Is Nothing OrElse IsDBNull(value) Then Return CType(0, GoodPriceGroup)
            Return CType(CInt(value), GoodPriceGroup)
        End Function

        ''' <summary>The level of a user (users.UserLevel).</summary>
        Public Function GetActiveUserLevelAsUserLevel(ByVal db As Database, ByVal userID As Integer) As UserLevel
            Dim value As Object = db.ExecuteScalar("SELECT UserLevel FROM users WHERE ID = ?", userID)
            If value Is Nothing OrElse IsDBNull(value) Then Return CType(0, UserLevel)
            Return CType(CInt(value), UserLevel)
        End Function

        ''' <summary>
        ''' Whether a document is printed, as StandardPrint says: Ever prints, Never does not (a
        ''' reprint asks instead), Question asks the user. For an operation being saved the answers
        ''' are print, do not print and cancel the saving; for other documents print, preview and
        ''' do not print. An answer given with "do not ask me again" becomes StandardPrint and is
        ''' saved to db.
        ''' </summary>
        Public Function GetPrintAction(ByVal isOperation As Boolean, ByVal caption As String, ByVal db As Database,
                                       ByVal isReprint As Boolean) As PrintAction
            Select Case StandardPrint
                Case TStandartPrint.Ever
                    Return PrintAction.Print
                Case TStandartPrint.Never
                    If Not isReprint Then Return PrintAction.DontPrint
            End Select

            Dim question As String = Dictionary.GetResource("chbPrintDocument.Text") & "?"
            If Not isOperation Then
                question &= Environment.NewLine & Dictionary.GetResource("strPrint") & " / " & Dictionary.GetResource("btnPreview.Text")
            End If
            Dim answer As MIMessageBox.DialogResult = MIMessageBox.Show(question, caption, MIMessageBox.MIMessageBoxButtons.YesNoCancel,
                                                                        MIMessageBox.MIMessageBoxIcon.Question,
                                                                        Dictionary.GetResource("strDontAskMeAgain"), False)
            Dim result As PrintAction
            Select Case answer
                Case MIMessageBox.DialogResult.Yes
                    result = PrintAction.Print
                Case MIMessageBox.DialogResult.No
                    result = If(isOperation, PrintAction.DontPrint, PrintAction.Preview)
                Case Else
                    Return If(isOperation, PrintAction.Cancel, PrintAction.DontPrint)
            End Select

            If MIMessageBox.CheckBoxChecked AndAlso (result = PrintAction.Print OrElse result = PrintAction.DontPrint) Then
                StandardPrint = If(result = PrintAction.Print, TStandartPrint.Ever, TStandartPrint.Never)
                SaveChanges(db)
            End If
            Return result
        End Function

    End Class

End Namespace
