' Part of a form for filtering operations and building the SQL that lists them. The partner,
' object, user and item text boxes each open a picker dialog on F4 or double-click. Each dialog
' starts from a Find on the typed text, and the chosen entry's ID goes into a selected-ID field
' that the clear button resets to zero. A key preview tracks whether Shift is held in
' m_ShiftPressed. The OK button starts ShowOperationListByFilters on a background task.
' GetOperationsByFiltersSQL turns a RequestFilter into a grouped query with a per-document total,
' using GetPriceColumnName to choose the price column.
Namespace Operations
Partial Public Class DocumentsManagerForm
    Inherits Controls.MIForm

#Region "Fields"

#Region "Goods"


#End Region

#Region "Partners"


#End Region

#Region "Objects"

#End Region

#Region "Users"

#End Region

#End Region

#Region "Designer Controls"

#End Region

#Region "Properties"

#Region "Hepler"

    ''' <summary>
    ''' Проверява дали е натиснат shift
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
        ' &H100 is the Windows WM_KEYDOWN message, and WParam carries the virtual key code.
        If (m.Msg = &H100) Then
            ' The flag is set only if it is not already set, so auto-repeated key-down messages
            ' while Shift is held change nothing.
            If ((m.WParam.ToInt32 = Keys.ShiftKey) And m_ShiftPressed = False) Then
                m_ShiftPressed = True
            End If
        End If

        ' &H101 is WM_KEYUP, and releasing Shift clears the flag unconditionally.
        If (m.Msg = &H101) Then
            If ((m.WParam.ToInt32 = Keys.ShiftKey)) Then
                m_ShiftPressed = False
            End If
        End If

        ' The base result is returned, so the key is not consumed here and still reaches the
        ' focused control.
        Return MyBase.ProcessKeyPreview(m)
    End Function

#End Region

#End Region


#Region "Partner"

    Private Sub tbPartner_DoubleClick(sender As Object, e As EventArgs) Handles tbPartner.DoubleClick
        ' A double-click reuses the F4 path by building a KeyEventArgs for Keys.F4, so both
        ' gestures open the same picker.
        tbPartner_KeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub tbPartner_KeyDown(sender As Object, e As KeyEventArgs) Handles tbPartner.KeyDown
        ' disableKeys blocks re-entry: it is set before the modal dialog opens and cleared after
        ' it closes, so a repeated F4 meanwhile is ignored.
        If (disableKeys = False) Then

            Select Case e.KeyCode

                Case Keys.F4
                    disableKeys = True
                    Common.CommonModule.busy(True)

                    Dim currentPartner = m_partners.Partner
                    ' Positions the shared m_partners on the trimmed typed text before the dialog
                    ' opens.
                    m_partners.Find(tbPartner.Text.Trim, False)

                    ' The dialog receives the same m_partners instance, so the selection made
                    ' inside it is read back through m_partners.Partner. Using disposes the dialog
                    ' afterwards.
                    Using PartnersAsPanelForm As New Nomenclatures.PartnersForm(m_partners, False, True)
                        ' On any result other than OK, the text box and the selected ID keep their
                        ' previous values.
                        If (PartnersAsPanelForm.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                            tbPartner.Text = m_partners.Partner.Company
                            m_SelectedPartnerID = m_partners.Partner.ID
                        End If
                    End Using

                    Common.CommonModule.busy(False)
                    disableKeys = False

            End Select

        End If
    End Sub

#End Region

#Region "Object"

    Private Sub tbObject_DoubleClick(sender As Object, e As EventArgs) Handles tbObject.DoubleClick
        ' Same F4 routing as for the partner box.
        tbObject_KeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub


    Private Sub tbObject_KeyDown(sender As Object, e As KeyEventArgs) Handles tbObject.KeyDown
        If (disableKeys = False) Then

            Select Case e.KeyCode

                Case Keys.F4
                    disableKeys = True
                    Common.CommonModule.busy(True)

                    Dim currentObject = m_objects.Object
                    ' Seeds the shared m_objects with the typed text, and the dialog works on that
                    ' same instance.
                    m_objects.Find(tbObject.Text.Trim, False)

                    Using ObjectsAsPanelForm As New Nomenclatures.ObjectsForm(m_objects, False, True)
                        If (ObjectsAsPanelForm.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                            tbObject.Text = m_objects.Object.Name
                            m_SelectedObjectID = m_objects.Object.ID
                        End If
                    End Using

                    Common.CommonModule.busy(False)
                    disableKeys = False

            End Select

        End If
    End Sub

#End Region

#Region "Operator"

    Private Sub tbUser_DoubleClick(sender As Object, e As EventArgs) Handles tbUser.DoubleClick
        ' The user box's double-click is routed to tbOperator_KeyDown, which handles
        ' tbUser.KeyDown.
        tbOperator_KeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub tbOperator_KeyDown(sender As Object, e As KeyEventArgs) Handles tbUser.KeyDown
        If (disableKeys = False) Then

            Select Case e.KeyCode

                Case Keys.F4
                    disableKeys = True
                    Common.CommonModule.busy(True)

                    ' Seeds m_users from the typed text, and after OK the chosen user is read back
                    ' from m_users.User.
                    m_users.Find(tbUser.Text.Trim, False)

                    Using UsersAsPanelForm As New Nomenclatures.UsersForm(m_users, False, True)
                        If (UsersAsPanelForm.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                            tbUser.Text = m_users.User.Name
                            m_SelectedUserID = m_users.User.ID
                        End If
                    End Using

                    Common.CommonModule.busy(False)
                    disableKeys = False

            End Select

        End If
    End Sub
#End Region

#Region "Item"

    Private Sub tbItem_DoubleClick(sender As Object, e As EventArgs) Handles tbItem.DoubleClick
        tbItem_KeyDown(sender, New KeyEventArgs(Keys.F4))
    End Sub

    Private Sub tbItem_KeyDown(sender As Object, e As KeyEventArgs) Handles tbItem.KeyDown
        If (disableKeys = False) Then

            Select Case e.KeyCode

                Case Keys.F4
                    disableKeys = True
                    Common.CommonModule.busy(True)

                    ' Seeds m_goods from the typed text, and after OK the chosen good is read back
                    ' from m_goods.Good.
                    m_goods.Find(tbItem.Text.Trim, False)

                    Using goodsAsPanelForm As New Nomenclatures.GoodsForm(m_goods, False, True)
                        If (goodsAsPanelForm.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                            tbItem.Text = m_goods.Good.Name
                            m_SelectedGoodID = m_goods.Good.ID
                        End If
                    End Using

                    Common.CommonModule.busy(False)
                    disableKeys = False

            End Select

        End If
    End Sub

#End Region

#Region "Filters buttons"

    ''' <summary>
    ''' Бутон натиснат за извличане операции по зададени п-ри
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFilterOk_Click(sender As System.Object, e As System.EventArgs) Handles btnFilterOk.Click
        ' The filter query runs on a thread-pool thread, and the click handler returns without
        ' waiting for it.
        Task.Factory.StartNew(New Action(AddressOf Me.ShowOperationListByFilters))
    End Sub

    ''' <summary>
    ''' Изчиства стойностите в панела за филтриране на резултатите
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFilterClear_Click(sender As System.Object, e As System.EventArgs) Handles btnFilterClear.Click
        tbDocNumberFrom.Text = String.Empty
        tbDocNumberTo.Text = String.Empty
        tbItem.Text = String.Empty
        tbPartner.Text = String.Empty
        ' The object text is cleared only when its box is enabled, so an object fixed by a
        ' disabled box survives a clear.
        If tbObject.Enabled Then
            tbObject.Text = String.Empty
        End If
        tbUser.Text = String.Empty
        tbQuantityFrom.Text = String.Empty
        tbQuantityTo.Text = String.Empty
        tbAmountFrom.Text = String.Empty
        tbAmountTo.Text = String.Empty

        ' Zero means no selection. The SQL builder likewise ignores IDs that are not greater than
        ' zero and falls back to the name text.
        m_SelectedGoodID = 0
        m_SelectedPartnerID = 0
        If tbObject.Enabled Then
            m_SelectedObjectID = 0
        End If
        m_SelectedUserID = 0

        ' Resets the period selector to its first entry.
        dateFilter.MyCmbPeriod.SelectedIndex = 0
    End Sub

#End Region

#Region "SQL"

    Private Function GetOperationsByFiltersSQL(requestFilter As RequestFilter) As String
        ' Numbers appended to the SQL below are converted with the current culture, so the culture
        ' is set first on the thread that runs this method.
        System.Threading.Thread.CurrentThread.CurrentCulture = Common.CommonModule.SetCultureBG()
        Dim sql As String
        Dim priceExpression As String
        ' With VATPrice the price column is used alone. Otherwise the VAT column is added per
        ' unit, e.g. PriceIn 10 + VAT 2 gives 12, multiplied by Qtty.
        If m_config.VATPrice Then
            priceExpression = String.Format("o1.{0}", GetPriceColumnName(requestFilter.OperType))
        Else
            priceExpression = String.Format("(o1.{0} + o1.{1})", GetPriceColumnName(requestFilter.OperType), GetVATColumnName(requestFilter.OperType))
        End If

        ' operationsWhere filters the inner subquery (alias o), which picks document numbers.
        ' joinedWhere filters the outer query, where the partner, object and user tables are
        ' joined.
        Dim operationsWhere As String = "AND o.OperType = " & CStr(CInt(requestFilter.OperType))
        Dim joinedWhere As String = String.Empty

        ' A MinAcct of zero or less means no lower bound on the document number.
        If requestFilter.MinAcct > 0 Then
            operationsWhere = operationsWhere & " AND o.Acct >= " & CStr(requestFilter.MinAcct)
        End If

        Dim havingClause As String

        If requestFilter.MaxAcct.HasValue Then
            operationsWhere = operationsWhere & " AND o.Acct <= " & requestFilter.MaxAcct
        End If

        ' Dates on or before 2000-01-01 count as unset. Only the date part is written, as a
        ' 'yyyy-MM-dd' literal, so the bounds include whole days.
        If Date.Compare(requestFilter.StartDate, New Date(2000, 1, 1)) > 0 Then
            operationsWhere = operationsWhere & " AND o.Date >= '" & requestFilter.StartDate.Date.ToString("yyyy-MM-dd") & "'"
        End If

        If Date.Compare(requestFilter.EndDate, New Date(2000, 1, 1)) > 0 Then
            operationsWhere = operationsWhere & " AND o.Date <= '" & requestFilter.EndDate.Date.ToString("yyyy-MM-dd") & "'"
        End If

        ' An ID takes precedence over the name. A name becomes a prefix match, e.g. "Ab" gives
        ' LIKE 'Ab%', after passing through QualifySQL.
        If requestFilter.GoodID > 0 Then
            operationsWhere = operationsWhere & " AND o.GoodID = " & CStr(requestFilter.GoodID)
        ElseIf requestFilter.GoodName.Length > 0 Then
            operationsWhere = operationsWhere & " AND o.GoodID IN (SELECT ID FROM Goods WHERE Name LIKE '" & Common.CommonModule.QualifySQL(requestFilter.GoodName) & "%')"
        End If

        If requestFilter.PartnerID > 0 Then
            operationsWhere = operationsWhere & " AND o.PartnerID = " & CStr(requestFilter.PartnerID)
        ElseIf requestFilter.PartnerName.Length > 0 Then
            ' A partner name cannot be tested in the subquery, which has no Partners join, so it
            ' goes into the outer WHERE against alias part.
            joinedWhere = joinedWhere & " AND part.Company LIKE '" & Common.CommonModule.QualifySQL(requestFilter.PartnerName) & "%'"
        End If

        If requestFilter.ObjectID > 0 Then
            operationsWhere = operationsWhere & " AND o.ObjectID = " & CStr(requestFilter.ObjectID)
        ElseIf requestFilter.ObjectName.Length > 0 Then
            joinedWhere = joinedWhere & " AND obj.Name LIKE '" & Common.CommonModule.QualifySQL(requestFilter.ObjectName) & "%'"
        End If

        If requestFilter.OperatorID > 0 Then
            operationsWhere = operationsWhere & " AND o.OperatorID = " & CStr(requestFilter.OperatorID)
        ElseIf requestFilter.UserName.Length > 0 Then
            joinedWhere = joinedWhere & " AND u.Name LIKE '" & Common.CommonModule.QualifySQL(requestFilter.UserName) & "%'"
        End If

        ' Quantity bounds apply to single operation rows inside the subquery. A document qualifies
        ' when any of its rows matches, and then all of its rows are summed, not only the matching
        ' ones.
        If requestFilter.MinQtty > 0 Then
            operationsWhere = operationsWhere & " AND Qtty >= " & CStr(requestFilter.MinQtty)
        End If

        If requestFilter.MaxQtty.HasValue Then
            operationsWhere = operationsWhere & " AND Qtty <= " & requestFilter.MaxQtty
        End If

        ' "HAVING 1=1" lets every amount condition start with AND. The amount bounds test the
        ' summed document total, e.g. rows 2×5 and 1×3 give 13, which passes a minimum of 10.
        havingClause = "HAVING 1=1"

        If requestFilter.MinTotalAmount.HasValue Then
            havingClause = havingClause & String.Format(" AND SUM({0} * o1.Qtty) >= ", priceExpression) & requestFilter.MinTotalAmount
        End If

        If requestFilter.MaxTotalAmount.HasValue Then
            havingClause = havingClause & String.Format(" AND SUM({0} * o1.Qtty) <= ", priceExpression) & requestFilter.MaxTotalAmount
        End If

        ' Types 1 and 2 also join Documents for InvoiceNumber, which must then appear in the GROUP
        ' BY. Placeholders: {0} price expression, {1} type, {2} outer filters, {3} subquery
        ' filters, {4} HAVING. Both variants drop rows whose PartnerID is not greater than zero.
        Select Case requestFilter.OperType
            Case 1, 2
                sql = String.Format("SELECT 
                    o1.Acct, 
                    d.InvoiceNumber,
                    o1.OperType, 
                    o1.[Date], 
                    o1.PartnerID, 
                    o1.ObjectID, 
                    o1.OperatorID AS UserID, 
                    SUM({0} * o1.Qtty) AS TotalAmount, 
                    part.Company AS PartnerName, 
                    obj.Name AS ObjectName, 
                    u.Name AS UserName 
                FROM 
                    ((((Operations o1 LEFT JOIN 
                    Documents d ON o1.Acct = d.Acct AND o1.Opertype = d.Opertype) LEFT JOIN
                    Partners part ON o1.PartnerID = part.Id) LEFT JOIN 
                    Objects obj ON o1.ObjectID = obj.ID) LEFT JOIN 
                    Users u ON o1.OperatorID = u.ID)
                WHERE 1=1
                    AND o1.OperType = {1} 
                    {2} 
                    AND o1.Acct IN ( 
                        SELECT 
                            Acct 
                        FROM 
                            Operations o
                        WHERE 1=1
                            {3} 
                        GROUP BY Acct 
                    ) 
                    AND o1.PartnerID > 0
                GROUP BY o1.Acct, o1.OperType, o1.Date, o1.PartnerID, o1.ObjectID, o1.OperatorID, part.Company, obj.Name, u.Name, d.InvoiceNumber
                {4}", priceExpression, CInt(requestFilter.OperType), joinedWhere, operationsWhere, havingClause)
            ' All other types return the same columns without InvoiceNumber and without the
            ' Documents join.
            Case Else
                sql = String.Format("SELECT 
                    o1.Acct, 
                    o1.OperType, 
                    o1.[Date], 
                    o1.PartnerID, 
                    o1.ObjectID, 
                    o1.OperatorID AS UserID, 
                    SUM({0} * o1.Qtty) AS TotalAmount, 
                    part.Company AS PartnerName, 
                    obj.Name AS ObjectName, 
                    u.Name AS UserName 
                FROM 
                    (((Operations o1 LEFT JOIN 
                    Partners part ON o1.PartnerID = part.Id) LEFT JOIN 
                    Objects obj ON o1.ObjectID = obj.ID) LEFT JOIN 
                    Users u ON o1.OperatorID = u.ID)
                WHERE 1=1
                    AND o1.OperType = {1} 
                    {2} 
                    AND o1.Acct IN ( 
                        SELECT 
                            Acct 
                        FROM 
                            Operations o
                        WHERE 1=1
                            {3} 
                        GROUP BY Acct 
                    ) 
                    AND o1.PartnerID > 0
                GROUP BY o1.Acct, o1.OperType, o1.Date, o1.PartnerID, o1.ObjectID, o1.OperatorID, part.Company, obj.Name, u.Name
                {4}", priceExpression, CInt(requestFilter.OperType), joinedWhere, operationsWhere, havingClause)
        End Select

        Return sql
    End Function

    ''' <summary>
    ''' A null type becomes 0 through GetValueOrDefault and falls to Case Else. Only 1, 3, 11 and 12
    ''' map to PriceIn, and every other value, listed or not, maps to PriceOut. For example,
    ''' OperType 1 in non-VAT mode yields "(o1.PriceIn + o1.&lt;VAT column&gt;)".
    ''' </summary>
    Private Function GetPriceColumnName(operType As Nullable(Of Common.CommonModule.TOperType)) As String
        Dim columnName As String

        Select Case CInt(operType.GetValueOrDefault())
            Case 2, 19, 13, 14, 4, 26, 27
                columnName = "PriceOut"
            Case 1, 3, 11, 12
                columnName = "PriceIn"
            Case Else
                columnName = "PriceOut"
        End Select

        Return columnName
    End Function

#End Region

End Class
End Namespace
