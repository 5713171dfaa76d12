Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Operations
''' <summary>
''' Dialog that attaches a note to an operation, offers the last notes of the same operation type,
''' and shows e-mail/phone or a VAT/ID number field depending on operation type and country.
''' </summary>
Public Class NoteForm

    ''' <summary>
    '''The number of last note options, which will be kept for combobox list reference
    ''' </summary>
    ''' <remarks></remarks>
    Const lastNotesCount As Integer = 5

#Region "Private Members"

    Private m_OperType As CommonModule.TOperType
    Private dbApplication As Database
    Const serializationFileName As String = "NoteForm.dat"
    Private m_Country As CommonModule.TCountry
    Private m_email As String
    Private m_phone As String
    Private m_VATNumber As String


#End Region ' Private Members

#Region "Constructors / Destructors"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="NoteForm"/> class.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub New(opType As CommonModule.TOperType, dbApp As Database,
                   country As CommonModule.TCountry,
                   Optional email As String = Nothing, _
                   Optional phone As String = Nothing,
                   Optional VATNumber As String = Nothing)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        m_OperType = opType
        dbApplication = dbApp

        ' Restores the note and both check boxes saved by btnOK_Click, so a permanent note
        ' reappears in a new dialog.
        Common.Serialization.Restore(serializationFileName, chbKeepNote, tbNote, chbApplyToAll)
        ' Setting Text raises TextChanged, which fills m_email trimmed and runs the e-mail check,
        ' so Email reflects the passed value with no edit.
        tbEmail.Text = email
        tbPhone.Text = phone
        tbVATNumber.Text = VATNumber
        m_Country = country

    End Sub

    ''' <summary>
    ''' Gets the set note.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetSetNote() As String
        Return tbNote.Text
    End Function

    ''' <summary>
    ''' Determines whether this instance has set note.
    ''' </summary>
    ''' <returns></returns>
    Public Function HasSetNote() As Boolean
        ' True with a blank note if an e-mail or phone is set.
        Return Not CommonModule.IsNullOrWhiteSpace(GetSetNote()) _
            OrElse Not CommonModule.IsNullOrWhiteSpace(m_email) _
            OrElse Not CommonModule.IsNullOrWhiteSpace(m_phone)
    End Function

#End Region
#Region "Properties"

    ''' <summary>
    ''' Gets the Note.
    ''' </summary>
    Public ReadOnly Property Note() As String
        Get
            Return tbNote.Text
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether this NoteForm has Note.
    ''' </summary>
    Public ReadOnly Property HasNote() As Boolean
        Get
            ' Unlike HasSetNote, a whitespace-only note counts here.
            Return tbNote.Text <> String.Empty
        End Get
    End Property


    ''' <summary>
    ''' Get the current email in the TextBox 
    ''' </summary>
    ''' <value>The email</value>
    Public ReadOnly Property Email() As String
        Get
            Return m_email
        End Get
    End Property

    ''' <summary>
    ''' Get the current phone in the TextBox 
    ''' </summary>
    ''' <value>The phone</value>
    Public ReadOnly Property Phone() As String
        Get
            Return m_phone
        End Get

    End Property

    ''' <summary>
    ''' Get the current VATNumber in the TextBox 
    ''' </summary>
    ''' <value>The VATNumber</value>
    Public Property VATNumber() As String
        Get
            ' chbVATNumber is checked by default and is shown only for Macedonia, so for other
            ' countries the stored number is always returned.
            If chbVATNumber.Checked Then
                Return m_VATNumber
            Else
                Return String.Empty
            End If

        End Get

        Set(value As String)
            m_VATNumber = value
            ' This raises TextChanged, which replaces m_VATNumber with the trimmed text, e.g. "
            ' 123 " is stored as "123".
            tbVATNumber.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Gets a value indicating whether the current note is to be used in all the document's rows.
    ''' </summary>
    Public ReadOnly Property IsApplyToAll() As Boolean
        Get
            Return chbApplyToAll.Checked
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether the note is kept as a permanent note.
    ''' </summary>
    Public ReadOnly Property IsPermanentNote() As Boolean
        Get
            Return chbKeepNote.Checked
        End Get
    End Property

#End Region ' Properties

#Region "Methods"

    ''' <summary>
    ''' Handles the Load event of the NoteForm control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub NoteForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not DesignMode Then

            'help
            CommonModule.SetHelpKeyword(Me, Me.Text)

            ' fill the note listbox with the last notes set
            FillNoteList()
            LocalizeForm()

        End If
    End Sub

    ''' <summary>
    ''' Handles the Click event of the btnOK control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only OK persists the note; Cancel leaves the saved values unchanged.
        Common.Serialization.Save(serializationFileName, tbNote, chbKeepNote, chbApplyToAll)
    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the cmbNoteList control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cmbNoteList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNoteList.SelectedIndexChanged

        ' SelectedIndex is -1 when the selection is cleared.
        If cmbNoteList.SelectedIndex >= 0 AndAlso cmbNoteList.SelectedItem IsNot Nothing Then
            ' Picking a listed note replaces whatever was typed.
            tbNote.Text = cmbNoteList.SelectedItem.ToString
        End If

    End Sub

    Private Sub tbEmail_TextChanged(sender As System.Object, e As System.EventArgs) _
            Handles tbEmail.TextChanged
        m_email = tbEmail.Text.Trim()
        ' An empty or whitespace e-mail is not flagged as an error.
        EmailErrorProvider.SetError(tbEmail, If(CommonModule.IsValidEmail(m_email) OrElse CommonModule.IsNullOrWhiteSpace(m_email),
                                                String.Empty,
                                                Dictionary.GetResource("strInvalidEmail")))
    End Sub

    Private Sub tbPhone_TextChanged(sender As System.Object, e As System.EventArgs) _
            Handles tbPhone.TextChanged
        m_phone = tbPhone.Text.Trim()
    End Sub


    Private Sub tbVATNumber_TextChanged(sender As System.Object, e As System.EventArgs) _
            Handles tbVATNumber.TextChanged
        m_VATNumber = tbVATNumber.Text.Trim()
    End Sub

    Private Sub tbEmail_Enter(sender As System.Object, e As System.EventArgs) Handles tbEmail.Enter
        m_email = tbEmail.Text.Trim()
        If Not CommonModule.IsNullOrWhiteSpace(m_email) Then
            ' The stored phone stays Nothing while tbPhone still shows text, until the phone text
            ' changes again.
            m_phone = Nothing
        End If
    End Sub

    Private Sub tbPhone_Enter(sender As System.Object, e As System.EventArgs) Handles tbPhone.Enter
        m_phone = tbPhone.Text.Trim()
        If Not CommonModule.IsNullOrWhiteSpace(m_phone) Then
            ' The stored e-mail stays Nothing while tbEmail still shows text, until the e-mail
            ' text changes again.
            m_email = Nothing
        End If
    End Sub

    Private Sub tbVATNumber_Enter(sender As System.Object, e As System.EventArgs) Handles tbVATNumber.Enter
        m_VATNumber = tbVATNumber.Text.Trim()
    End Sub

    ''' <summary>
    ''' Fills the note list.
    ''' </summary>
    Private Sub FillNoteList()

        'sql query to get the last X unique notes
        Dim sqlString As String = String.Format("SELECT TOP {0} [Note], MAX(Date) FROM operations " _
                                                & CStr(IIf(dbApplication.DatabaseType = Database.DatabaseTypes.SQLServer, "WITH (NOLOCK)", "")) _
                                                & " WHERE OperType = ? AND [Note] <> ' ' GROUP BY [Note] ORDER BY 2 DESC", lastNotesCount)
        Dim dr As IDataReader = Nothing

        Try
            ' The operation type fills the single ? parameter as an integer.
            dr = dbApplication.ExecuteReader(sqlString, CInt(m_OperType))

            While dr.Read

                'get string from db with the actual note
                Dim note As String = dr("Note").ToString
                'and insert note to he listbox if it is not already contained
                If Not cmbNoteList.Items.Contains(note) Then
                    cmbNoteList.Items.Add(note)
                End If
            End While

        Catch Exc As Exception
            ' On a failed query the error is logged and the list keeps whatever was read.
            CommonModule.WriteError(Exc, "NoteForm.FillNoteList")

        Finally

            'close data resource
            If dr IsNot Nothing Then
                ' Runs on success and failure so the reader is always closed.
                dr.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Localizes the form.
    ''' </summary>
    Private Sub LocalizeForm()
        tbEmail.Visible = False
        lblEmail.Visible = False

        tbPhone.Visible = False
        lblPhone.Visible = False

        tbVATNumber.Visible = False
        lblVATNumber.Visible = False
        chbVATNumber.Visible = False

        ' All optional rows hidden: the form ends below chbApplyToAll, e.g. 154 + 20 + 32 = 206.
        Me.Height = chbApplyToAll.Bottom + 32

        If m_OperType = CommonModule.TOperType.otClientInvoice OrElse
            m_OperType = CommonModule.TOperType.otClientTaxInvoice OrElse
            m_OperType = CommonModule.TOperType.otDirectClientWHTaxInvoice Then
            Select Case m_Country
                Case CommonModule.TCountry.cEnglish

                    tbEmail.Visible = True
                    lblEmail.Visible = True

                    tbPhone.Visible = True
                    lblPhone.Visible = True

                    ' e.g. 209 + 13 + 40 = 262 with the designer label size.
                    Me.Height = lblPhone.Bottom + 40
                Case CommonModule.TCountry.Macedonia

                    tbVATNumber.Visible = True

                    ' The check box takes the label's place and text, so the label stays hidden.
                    lblVATNumber.Visible = False

                    chbVATNumber.Visible = True
                    chbVATNumber.Location = lblVATNumber.Location
                    ' Puts the box at 180, level with tbVATNumber, instead of the label's 183.
                    chbVATNumber.Top = chbVATNumber.Top - 3
                    chbVATNumber.Text = lblVATNumber.Text

                    Me.Height = tbVATNumber.Bottom + 40
                Case CommonModule.TCountry.Kazakhstan

                    tbVATNumber.Visible = True
                    lblVATNumber.Visible = True

                    lblVATNumber.Text = "ИИН/БИН"
                    ' The check box stays hidden but checked, so VATNumber always returns the
                    ' entered value.
                    chbVATNumber.Checked = True

                    Me.Height = tbVATNumber.Bottom + 40

            End Select
        End If

    End Sub

#End Region ' Methods


End Class
End Namespace
