' Handles partner and object choice on the touch-screen sale form, picks default objects and
' partners from operation history, and saves and restores the form's state. LoadControlsState
' reads button tags from serialized state files and reads settings through
' ElementStatePersistency. SaveControlsState writes those settings back and starts
' SaveOperationState, which writes the tags asynchronously while holding saveOperationMutex. Both
' state paths switch the shared ElementStatePersistency.FolderIndex to "1" and put it back
' afterwards. Context menus for nomenclature items and groups are built through AddMenuItem, and
' the group up and down handlers reorder a group and redraw the group buttons.
Imports System.Threading
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls
Imports Telbebex.Data.Database
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup.Configuration
Imports Telbebex.Operations.Sale
Imports Telbebex.Printing.TouchScreenPrinting
Imports TransferClass
Imports Telbebex.Common.Delegates
Imports Telbebex.UsersManagement

Namespace Operations
Partial Public Class TouchScreenNewForm
  Inherits OperationsForm

#Region "Fields"

#End Region

#Region "Methods"

  ''' <summary>
  ''' Rejects a partner change once the sale holds goods if the new partner's discount or price
  ''' group differs from the old one's, because lines already priced would no longer match. In every
  ''' other case the change is allowed.
  ''' </summary>
  Private Function ValidatePartnerChoice(oldPartnerID As Integer, newPartnerID As Integer) As Boolean
    ' The count includes every row. The first row needs a
    ' positive GoodID for the sale to count as holding goods.
    If dgView.Rows.Count > 0 AndAlso CInt(m_operation.OperationTable.Rows(0)("GoodID")) > 0 Then
      ' A zero old partner ID means there is nothing to compare against, so the change is allowed.
      If oldPartnerID = 0 Then Return True
      m_partners.FindWithGroupChange(oldPartnerID)
      ' The old partner is captured right after its own lookup, because the next lookup replaces
      ' m_partners.Partner.
      Dim oldPartner As TPartner = m_partners.Partner
      m_partners.FindWithGroupChange(newPartnerID)
      If oldPartner.Discount <> m_partners.Partner.Discount OrElse
         oldPartner.PriceGroup <> m_partners.Partner.PriceGroup Then
        MIMessageBox.Show(m_operation.GetResourceString("strCannotChangePartner"),
                          m_operation.GetResourceString("strWarning"),
                          MIMessageBox.MIMessageBoxButtons.OK,
                          MIMessageBox.MIMessageBoxIcon.Warning)
        ' Putting the old partner back keeps m_partners pointing at the partner the sale still
        ' uses.
        m_partners.Partner = oldPartner
        Return False
      End If
    End If
    Return True
  End Function

  ''' <summary>
  ''' Shows the partner's company on the button and caches its trimmed tax number. A missing tax
  ''' number becomes an empty string, so later code can use m_VATNumber without a null check.
  ''' </summary>
  Private Sub SetSelectedPartner(partnerID As Integer)
    m_partners.Find(partnerID)
    btnPartner.Text = m_partners.Partner.Company
    If m_partners.Partner.TaxNo Is Nothing Then
      m_VATNumber = String.Empty
    Else
      m_VATNumber = m_partners.Partner.TaxNo.Trim
    End If
  End Sub

  Private Sub SetSelectedObject(objectID As Integer)
    m_objects.Find(objectID)
  End Sub

  ''' <summary>
  ''' Picks the default object: the one with the most distinct accounts in operations of type 2.
  ''' Ties go to IsVeryUsed ascending, then the lowest ID. For example, object 3 with 7 distinct
  ''' accounts wins over object 2 with 4. The Access query counts rows of a DISTINCT subquery
  ''' because Access has no count(DISTINCT). The other two dialects also return AcctCount, but
  ''' ExecuteScalar takes only the first column, ID.
  ''' </summary>
  Private Function GetObjectID() As Integer
    Dim SQL As String = Nothing
    Select Case m_sale.DatabaseApplication.DatabaseType
      Case DatabaseTypes.MSAccess
        SQL = "SELECT TOP 1 Objects.ID FROM
(
SELECT Objects.ID, Objects.IsVeryUsed,
(
SELECT count(Operations.Acct)
FROM
(SELECT DISTINCT Operations.Acct, Operations.ObjectID, Operations.OperType FROM Operations)
WHERE Operations.ObjectID = Objects.ID And Operations.OperType = 2 And Objects.Deleted = 0
) As AcctCount
FROM Objects
WHERE Objects.Deleted = 0
)
ORDER BY [AcctCount] DESC, Objects.IsVeryUsed, Objects.ID"
      Case DatabaseTypes.MySQL
        SQL = "SELECT Objects.ID,
(
SELECT count(DISTINCT Operations.Acct)
FROM Operations
WHERE Operations.ObjectID = Objects.ID AND Operations.OperType = 2 And Objects.Deleted = 0
) As AcctCount
FROM Objects
WHERE Objects.Deleted = 0
ORDER BY [AcctCount] DESC, Objects.IsVeryUsed, Objects.ID
LIMIT 1"
      Case DatabaseTypes.SQLServer
        SQL = "SELECT TOP 1 Objects.ID,
(
SELECT count(DISTINCT Operations.Acct)
FROM Operations
WHERE Operations.ObjectID = Objects.ID AND Operations.OperType = 2 And Objects.Deleted = 0
) As AcctCount
FROM Objects
WHERE Objects.Deleted = 0
ORDER BY [AcctCount] DESC, Objects.IsVeryUsed, Objects.ID"
    End Select

    Dim resultObj As Object = m_sale.DatabaseApplication.ExecuteScalar(SQL)
    ' A DBNull result falls back to object 1.
    If Not IsDBNull(resultObj) Then Return CInt(resultObj)

    Return 1
  End Function

  ''' <summary>
  ''' Picks the default partner using the same account-count ranking as GetObjectID, with extra
  ''' tie-breakers. PartnersType maps partner 1 to -1 and Type 1 to 0, and keeps other types. It is
  ''' sorted descending, so partner 1 comes last among equal counts. For example, if partners 1 and
  ''' 5 both have zero accounts and partner 5 has Type 1, then partner 5 (0) sorts before partner 1
  ''' (-1).
  ''' </summary>
  Private Function GetPartnerID() As Integer
    Dim SQL As String = Nothing
    Select Case m_sale.DatabaseApplication.DatabaseType
      Case DatabaseTypes.MSAccess
        SQL = "SELECT TOP 1 Partners.ID FROM
(
SELECT Partners.ID, IIF(Partners.ID = 1, -1, IIF(Partners.Type = 1, 0, Partners.Type)) AS PartnersType, IIF(Partners.ID = 1, 1, Partners.IsVeryUsed) AS PartnersIsVeryUsed,
(
SELECT count(Operations.Acct)
FROM
(SELECT DISTINCT Operations.Acct, Operations.PartnerID, Operations.OperType FROM Operations)
WHERE Operations.PartnerID = Partners.ID And Operations.OperType = 2 And Partners.Deleted = 0
) As AcctCount
FROM Partners
WHERE Partners.Deleted = 0
)
ORDER BY [AcctCount] DESC, PartnersType DESC, PartnersIsVeryUsed, Partners.ID"
      Case DatabaseTypes.MySQL
        SQL = "SELECT Partners.ID, IF(Partners.ID = 1, -1, IF(Partners.Type = 1, 0, Partners.Type)) AS PartnersType, IF(Partners.ID = 1, 1, Partners.IsVeryUsed) AS PartnersIsVeryUsed,
(
SELECT count(DISTINCT Operations.Acct)
FROM Operations
WHERE Operations.PartnerID = Partners.ID AND Operations.OperType = 2 And Partners.Deleted = 0
) As AcctCount
FROM Partners
WHERE Partners.Deleted = 0
ORDER BY [AcctCount] DESC, PartnersType DESC, PartnersIsVeryUsed, Partners.ID
LIMIT 1"
      Case DatabaseTypes.SQLServer
        SQL = "SELECT TOP 1 Partners.ID, CASE WHEN Partners.ID = 1 THEN -1 WHEN Partners.Type = 1 THEN 0 ELSE Partners.Type END AS PartnersType, CASE WHEN Partners.ID = 1 THEN 1 ELSE Partners.IsVeryUsed END AS PartnersIsVeryUsed,
(
SELECT count(DISTINCT Operations.Acct)
FROM Operations
WHERE Operations.PartnerID = Partners.ID AND Operations.OperType = 2 And Partners.Deleted = 0
) As [AcctCount]
FROM Partners
WHERE Partners.Deleted = 0
ORDER BY [AcctCount] DESC, PartnersType DESC, PartnersIsVeryUsed, Partners.ID"
    End Select

    Dim resultObj As Object = m_sale.DatabaseApplication.ExecuteScalar(SQL)
    If Not IsDBNull(resultObj) Then Return CInt(resultObj)

    Return 1
  End Function

  ''' <summary>
  ''' Restores the form from two serialized state files and the TouchScreen settings section. When
  ''' isUserChange is True, the sale's partner is left alone; for a non-operator, the object and
  ''' group maps are still restored.
  ''' </summary>
  Private Sub LoadControlsState(Optional isUserChange As Boolean = False)
    Try

      Dim btnGoodsGroups = New Button
      Dim btnPartnersGroups = New Button
      ' btnCompany and btnDocNote are throwaway buttons that only carry tags; they match the last
      ' two anonymous buttons written by SaveOperationStateInternal (the payments-menu tag and the
      ' document note).
      Dim btnCompany = New Button
      Dim btnDocNote = New Button
      Restore(String.Format(stateFileName, String.Empty), btnPartner, cmbObjects, btnExit, btnGroupsUp, btnCollapse, btnCompany, btnDocNote)
      Restore(String.Format(stateFileName, "_groups"), btnGoodsGroups, btnPartnersGroups)
      If btnDocNote.Tag IsNot Nothing Then m_operation.DocNote = btnDocNote.Tag.ToString
      ' With no saved tag, the collapse state starts as False.
      If btnCollapse.Tag Is Nothing Then
        btnCollapse.Tag = False
      End If

      mnuPaymentsContext.Tag = btnCompany.Tag

      ' A missing tag gives -1, which forces GetPartnerID. The same happens when the saved partner
      ' no longer exists (no Deleted value) or is flagged deleted (-1).
      Dim currentPartner As Integer = If(btnPartner.Tag Is Nothing, -1, CInt(btnPartner.Tag))
      Dim deleted = m_sale.DatabaseApplication.ExecuteScalar("SELECT Deleted FROM Partners WHERE ID = ?", currentPartner)
      If currentPartner = -1 OrElse IsNothing(deleted) OrElse CInt(deleted) = -1 Then currentPartner = GetPartnerID()

      If Not isUserChange Then m_sale.PartnerID = currentPartner

      ' FolderIndex is shared, so its old value is kept here and restored after loading. That way,
      ' other users of ElementStatePersistency keep their folder.
      Dim oldFolderIndex = ElementStatePersistency.FolderIndex
      statePersistency = New ElementStatePersistency
      ElementStatePersistency.FolderIndex = "1"
      statePersistency.Load(String.Format(stateFileName, String.Empty))
      ' The default panel width is 40% of the form. For example, a 1000-pixel form gives 400.
      pnlLeft.Width = CInt(statePersistency.ReadState("TouchScreen", "pnlLeft.Width", CInt(Me.Width * 0.4)))

      tempSettings.ObjectID = CInt(statePersistency.ReadState("TouchScreen", "ObjectID", 1))
      tempSettings.PartnerID = CInt(statePersistency.ReadState("TouchScreen", "PartnerID", 1))
      tempSettings.OldPartnerID = CInt(statePersistency.ReadState("TouchScreen", "OldPartnerID", 1))
      tempSettings.PrintAction = CByte(statePersistency.ReadState("TouchScreen", "PrintAction", CByte(1)))
      tempSettings.IsVeryUsed = CBool(statePersistency.ReadState("TouchScreen", "IsVeryUsed", False))
      tempSettings.IsAvailable = CBool(statePersistency.ReadState("TouchScreen", "IsAvailable", False))
      tempSettings.IsGroupSimilarItems = CBool(statePersistency.ReadState("TouchScreen", "IsGroupSimilarItems", False))
      isGroupSimilarItems = tempSettings.IsGroupSimilarItems
      tempSettings.IsCode = CBool(statePersistency.ReadState("TouchScreen", "IsCode", False))
      tempSettings.IsPrice = CBool(statePersistency.ReadState("TouchScreen", "IsPrice", False))
      tempSettings.IsImage = CBool(statePersistency.ReadState("TouchScreen", "IsImage", False))
      tempSettings.IsSound = CBool(statePersistency.ReadState("TouchScreen", "IsSound", True))
      tempSettings.IsDeleteRow = CBool(statePersistency.ReadState("TouchScreen", "IsDeleteRow", True))
      tempSettings.IsDiscount = CBool(statePersistency.ReadState("TouchScreen", "IsDiscount", True))
      tempSettings.IsStoreQuantity = CBool(statePersistency.ReadState("TouchScreen", "IsStoreQuantity", True))
      ElementStatePersistency.FolderIndex = oldFolderIndex

      ' An operator switching user keeps the current object and group maps; every other case loads
      ' them from the saved state.
      If Not isOperator OrElse Not isUserChange Then
        m_objects.Find(tempSettings.ObjectID)
        ' ID 0 means the saved object was not found, so object 1 is used and stored back into the
        ' settings.
        If (m_objects.Object.ID = 0) Then
          m_sale.ObjectID = 1
          tempSettings.ObjectID = 1
        Else
          m_sale.ObjectID = m_objects.Object.ID
        End If

        m_goodsGroups = CType(btnGoodsGroups.Tag, Dictionary(Of Integer, Integer))
        partnersGroups = CType(btnPartnersGroups.Tag, Dictionary(Of Integer, Integer))
      End If

      NomenclatureChange(m_sale.ObjectID)

      m_partners.Find(tempSettings.PartnerID)
      ' If the saved partner is not found (ID 0), the operation falls back to partner 1.
      m_operation.PartnerID = CInt(IIf(m_partners.Partner.ID = 0, 1, m_partners.Partner.ID))

    Catch ex As Exception
      WriteError(ex, "TouchScreennewForm.LoadControlsState")
    End Try
  End Sub

  ''' <summary>
  ''' Writes back the same TouchScreen keys that LoadControlsState reads. OldPartnerID is first set
  ''' to the current partner, so the next load knows which partner was last active.
  ''' </summary>
  Private Sub SaveControlsState()
    Try
      oldFolderIndex = ElementStatePersistency.FolderIndex
      statePersistency = New ElementStatePersistency
      tempSettings.OldPartnerID = m_partners.Partner.ID
      ElementStatePersistency.FolderIndex = "1"
      statePersistency.Load(String.Format(stateFileName, String.Empty))
      statePersistency.WriteState("TouchScreen", "pnlLeft.Width", pnlLeft.Width)
      statePersistency.WriteState("TouchScreen", "ObjectID", tempSettings.ObjectID)
      statePersistency.WriteState("TouchScreen", "PartnerID", tempSettings.PartnerID)
      statePersistency.WriteState("TouchScreen", "OldPartnerID", tempSettings.OldPartnerID)
      statePersistency.WriteState("TouchScreen", "PrintAction", tempSettings.PrintAction)
      statePersistency.WriteState("TouchScreen", "IsVeryUsed", tempSettings.IsVeryUsed)
      statePersistency.WriteState("TouchScreen", "IsAvailable", tempSettings.IsAvailable)
      statePersistency.WriteState("TouchScreen", "IsGroupSimilarItems", tempSettings.IsGroupSimilarItems)
      statePersistency.WriteState("TouchScreen", "IsCode", tempSettings.IsCode)
      statePersistency.WriteState("TouchScreen", "IsPrice", tempSettings.IsPrice)
      statePersistency.WriteState("TouchScreen", "IsImage", tempSettings.IsImage)
      statePersistency.WriteState("TouchScreen", "IsSound", tempSettings.IsSound)
      statePersistency.WriteState("TouchScreen", "IsDeleteRow", tempSettings.IsDeleteRow)
      statePersistency.WriteState("TouchScreen", "IsDiscount", tempSettings.IsDiscount)
      statePersistency.WriteState("TouchScreen", "IsStoreQuantity", tempSettings.IsStoreQuantity)
      ' The tag state is queued asynchronously before the settings file is saved. This call does
      ' not wait for it.
      SaveOperationState()
      statePersistency.Save(String.Format(stateFileName, String.Empty))
      ElementStatePersistency.FolderIndex = oldFolderIndex
    Catch ex As Exception
      WriteError(ex, "TouchScreennewForm.SaveControlsState")
    End Try
  End Sub

  ''' <summary>
  ''' BeginInvoke runs the delegate on a thread-pool thread and returns at once, so the caller never
  ''' blocks on file writes.
  ''' </summary>
  Protected Overrides Sub SaveOperationState()
    SaveOperationStateAsync.BeginInvoke(Nothing, Nothing)
  End Sub

  ''' <summary>
  ''' Collects button tags and serializes them into the main and "_groups" state files that
  ''' LoadControlsState restores.
  ''' </summary>
  Private Sub SaveOperationStateInternal()
    ' The partner tag is at least 1. For example, PartnerID 0 is saved as 1.
    btnPartner.Tag = Math.Max(m_sale.PartnerID, 1)

    ' The operation table is kept only while a payment is in progress, so an unfinished payment
    ' can be restored.
    btnExit.Tag = If(IsPayment(), m_operation.OperationTable, Nothing)

    btnGroupsUp.Tag = Nothing
    If Not contextGoods.Groups.Selected Is Nothing Then
      ' The group tag holds two values: the groups index and the first selected group.
      Dim group As New List(Of Object)
      group.Add(contextGoods.Groups.Index) 'GROUP_INDEX
      group.Add(contextGoods.Groups.Selected(0))
      btnGroupsUp.Tag = group
    End If

    ' The mutex keeps overlapping asynchronous saves from writing the state files at the same
    ' time. ReleaseMutex in Finally frees it even when a save throws.
    saveOperationMutex.WaitOne()
    Try

    Common.Serialization.Save(String.Format(stateFileName, String.Empty),
         m_operation.GetLockedObjectID,
         btnPartner,
         cmbObjects,
         btnExit,
         btnGroupsUp,
         btnCollapse,
         New Button With {
         .Tag = mnuPaymentsContext.Tag
         },
         New Button With {
         .Tag = m_operation.DocNote
         })
    Common.Serialization.Save(String.Format(stateFileName, "_groups"),
         New Button With {
         .Tag = contextGoods.Groups.GetIndex
         },
         New Button With {
         .Tag = If(contextPartners.Groups.GetIndex, partnersGroups)
         })

    Finally
      saveOperationMutex.ReleaseMutex()
    End Try
  End Sub

  ''' <summary>
  ''' In read-only operator lock mode, the sale is forced back to the saved object. After the
  ''' filters are applied, the object's name is passed to SetMDIObject.
  ''' </summary>
  Private Sub RestoreSettings()
    If operatorLock = OperatorLockMode.OperatorLockReadOnly Then
      m_sale.ObjectID = tempSettings.ObjectID
    End If

    SetSettingsFilters()

    m_objects.Find(m_sale.ObjectID)

    SetMDIObject.Invoke(m_objects.Object.Name)
  End Sub

  ''' <summary>
  ''' Builds one left-aligned menu item wired to the given handler. New Padding(left) applies the
  ''' item's left padding to all four sides, and the width is measured from the text in the given
  ''' font.
  ''' </summary>
  Private Sub AddMenuItem(ByRef menu As ContextMenuStrip, name As String, ByRef mnuFont As Font, text As String, ByRef [event] As EventHandler, Optional ByRef tag As DataRow = Nothing)
    Dim mnuItem As New MIToolStripMenuItem
    mnuItem.Name = name
    mnuItem.Tag = tag
    mnuItem.Font = mnuFont
    mnuItem.TextAlign = ContentAlignment.MiddleLeft
    mnuItem.Padding = New Padding(mnuItem.Padding.Left)
    mnuItem.Text = text
    mnuItem.Width = CInt(GraphicsHelper.MeasureString(mnuItem.Text, mnuItem.Font).Width)
    AddHandler mnuItem.Click, [event]
    menu.Items.Add(mnuItem)
  End Sub

  Private Sub CreateNomenclatureContextMenu(ByRef menu As ContextMenuStrip)
    ' Each menu gets its own bold 4.5 mm font, which is disposed together with the menu. The edit
    ' caption uses the goods resource when context is contextGoods and the partners one otherwise.
    Dim mnuFont = New Font(mnuNomenclatureContext.Font.FontFamily, MillimetresToPoints(4.5), FontStyle.Bold)
      AddMenuItem(menu, "mnuEdit", mnuFont,
                  Resources.Dictionary.GetResource(If(context Is contextGoods, "strHelpEditGood", "PartnersEditForm.Text")),
                  AddressOf btnNomenclatureContextMenuEdit_Click)
      AddMenuItem(menu, "mnuPicture", mnuFont, Resources.Dictionary.GetResource("strPictures"), AddressOf btnNomenclatureContextMenuPicture_Click)
    AddHandler menu.Disposed, Sub(s, ev) mnuFont.Dispose()
  End Sub

  Private Sub CreateNomenclatureGroupContextMenu(ByRef menu As ContextMenuStrip)
    Dim mnuFont = New Font(mnuNomenclatureContext.Font.FontFamily, MillimetresToPoints(4.5), FontStyle.Bold)
      AddMenuItem(menu, "mnuEdit", mnuFont,
                  Resources.Dictionary.GetResource(If(context Is contextGoods, "strHelpEditGood", "PartnersEditForm.Text")),
                  AddressOf btnNomenclatureGroupContextMenuEdit_Click)
      AddMenuItem(menu, "mnuPicture", mnuFont, Resources.Dictionary.GetResource("strPictures"), AddressOf btnNomenclatureGroupContextMenuPicture_Click)
      ' An empty item separates the edit and picture entries from the reorder entries.
      menu.Items.Add(New MIToolStripMenuItem)
      AddMenuItem(menu, "mnuUp", mnuFont, Resources.Dictionary.GetResource("strUp"), AddressOf btnGroupUp_Click)
      AddMenuItem(menu, "mnuDown", mnuFont, Resources.Dictionary.GetResource("strDown"), AddressOf btnGroupDown_Click)
    AddHandler menu.Disposed, Sub(s, ev) mnuFont.Dispose()
  End Sub

  ''' <summary>
  ''' Moves a group one place up. It expects the menu item's Tag to hold the group's DataRowView.
  ''' The row index is lowered with a floor of 0, so a group already at 0 stays at 0.
  ''' </summary>
  Private Sub btnGroupUp_Click(sender As Object, e As EventArgs)
    Try
      Dim row As DataRowView = CType(CType(sender, MIToolStripMenuItem).Tag, DataRowView)
      context.Groups.ChangeIndex(CInt(row("Index")), -1)
      Dim index = CInt(row("Index")) - 1
      If index < 0 Then index = 0
      row("Index") = index
      ' Redrawing from position 0 shows the new order.
      RefreshGoodsGroupsButtons(0)
    Catch ex As Exception
      WriteError(ex, "TouchScreennewForm.btnGroupUp_Click")
    End Try
  End Sub

  ''' <summary>
  ''' Moves a group one place down. The row index is raised by 1 with no upper bound applied here.
  ''' </summary>
  Private Sub btnGroupDown_Click(sender As Object, e As EventArgs)
    Try
      Dim row As DataRowView = CType(CType(sender, MIToolStripMenuItem).Tag, DataRowView)
      context.Groups.ChangeIndex(CInt(row("Index")), 1)
      row("Index") = CInt(row("Index")) + 1
      RefreshGoodsGroupsButtons(0)
    Catch ex As Exception
      WriteError(ex, "TouchScreennewForm.btnGroupDown_Click")
    End Try
  End Sub

#End Region

End Class
End Namespace
