' Resizes and repositions the controls of the document-selection dialog to fit the interface
' language, using hard-coded pixel tables. One method reads two values held by the form,
' m_ChosenDocumentType and m_Config.Language, and writes widths, heights and locations straight
' onto the form and its child controls. The document type picks one of two Select Case tables and
' the language picks a row within it. The grid and the date filter keep the same width throughout,
' so only the right-hand column of buttons, sort options, search labels and check boxes and the
' overall form width change. It dereferences the controls directly, so it can only run once they
' exist, and any layout set earlier is overwritten.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common.Utilities
Imports Telbebex.Common.FormsUtils

Namespace Operations
Partial Public Class ChooseDocumentForm
    Inherits Controls.MIForm

#Region " Localize Controls "

    ''' <summary>
    ''' Applies a fixed geometry per language, with no measuring of text, so a longer translated
    ''' caption needs its numbers edited here by hand. Across all rows the figures follow one
    ''' pattern. The form width is the button X plus the button width plus 22. The sort group's
    ''' right edge sits 2 px past the buttons' right edge. lbSearchText is 2 px wider than the
    ''' group, lbSearch and both check boxes match the group width, and each radio button is 8 px
    ''' narrower than the group. Keeping these relations when adding a language keeps the column
    ''' aligned.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()
        ' Delivery-for-input-control documents get the larger table, which also positions the
        ' individual sort radio buttons and the group's height. Every other document type falls to
        ' the shorter table in the Else part, which sets widths and the group's position only.
        If m_ChosenDocumentType = DocumentType.DeliveryForInputControl Then
            ' Cases mix TLanguage members with bare integers. Select Case takes the first matching
            ' case, so if a member's underlying value also appears in a later numeric list, only
            ' the earlier row is used.
            Select Case m_Config.Language
                Case TLanguage.English ' English
                    ' Worked check of the width rule: button X 530 plus button width 106 plus 22
                    ' gives 658.
                    Me.Width = 658
                    ' The date filter and the grid both stay 522 wide in every row of both tables,
                    ' so the right-hand column can start at X 530 to 534 in all of them.
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 106
                    Me.btnCancel.Width = 106
                    Me.btnDeleteDoc.Width = 106
                    ' The group right edge is 530 + 108 = 638, which is 2 px past the buttons'
                    ' right edge of 530 + 106 = 636.
                    Me.grpSortOrder.Width = 108
                    ' The group height is the last radio button's Y plus 20 (116 + 20 = 136). Its
                    ' bottom therefore lands at 234 + 136 = 370, just above lbSearchText at Y 372.
                    Me.grpSortOrder.Height = 136
                    ' The radio width of 100 is the group width of 108 minus 8, which leaves the 4
                    ' px left offset and a matching margin.
                    Me.rdbByDocument.Width = 100
                    Me.rdbByCompany.Width = 100
                    ' Company, object and date options get a height of 32, presumably for captions
                    ' that wrap onto two lines. Their Y steps of 28 to 32 below follow from that
                    ' height.
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 100
                    Me.rdbByObject.Height = 32
                    Me.rdbByDate.Width = 100
                    Me.rdbByDate.Height = 32
                    Me.rdbByOperator.Width = 100
                    Me.lbSearchText.Width = 110
                    Me.lbSearch.Width = 108
                    Me.chbFilter.Width = 108
                    Me.chbOption.Width = 108
                    ' The grid width is repeated in every row even though it never varies.
                    Me.dgView.Width = 522

                    ' The group's Y is chosen so that group Y plus group height comes to 370 in
                    ' most rows, keeping the label below it free.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 234)
                    ' Radio locations are relative to grpSortOrder, not the form. The first option
                    ' sits at (4, 16) in every row that sets radio positions.
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 56)
                    Me.rdbByDate.Location = New Drawing.Point(4, 84)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 116)
                    ' OK, Cancel and Delete keep Y 8, 36 and 65 in every row; only their X and
                    ' width change.
                    Me.btnOK.Location = New Drawing.Point(530, 8)
                    Me.btnCancel.Location = New Drawing.Point(530, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(530, 65)
                    ' In this row the search label lines up with the buttons at X 530. In most
                    ' other rows it takes X 534 while lbSearch below it stays at 530.
                    Me.lbSearchText.Location = New Drawing.Point(530, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' A row keyed only by numeric language values; it shares its numbers with rows
                ' 8/15 and 18 except for the narrower column.
                Case 0, 12, 16
                    ' 534 + 82 + 22 = 638.
                    Me.Width = 638
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 82
                    Me.btnCancel.Width = 82
                    Me.btnDeleteDoc.Width = 82
                    ' 88 is the button width of 82 plus 6, because the buttons start 4 px right of
                    ' the group: the right edges are 618 and 616.
                    Me.grpSortOrder.Width = 88
                    Me.grpSortOrder.Height = 124
                    Me.rdbByDocument.Width = 80
                    Me.rdbByCompany.Width = 80
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 80
                    Me.rdbByDate.Width = 80
                    Me.rdbByDate.Height = 32
                    Me.rdbByOperator.Width = 80
                    Me.lbSearchText.Width = 90
                    Me.lbSearch.Width = 88
                    Me.chbFilter.Width = 88
                    Me.chbOption.Width = 88
                    Me.dgView.Width = 522

                    ' 246 + 124 = 370, the same bottom edge as the first row.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 246)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 60)
                    Me.rdbByDate.Location = New Drawing.Point(4, 72)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 104)
                    ' Buttons shift to X 534 here, 4 px right of the group, while the form width
                    ' formula still holds.
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    ' lbSearch, chbFilter and chbOption sit at X 530 with Y 388, 404 and 423 in
                    ' every row of both tables.
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' Two language values share this row. The case list matches either, and a
                ' duplicate with an earlier case never reaches here.
                Case TLanguage.French, 9 ' Franch
                    Me.Width = 643
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 87
                    Me.btnCancel.Width = 87
                    Me.btnDeleteDoc.Width = 87
                    Me.grpSortOrder.Width = 93
                    ' Height 116 is rdbByOperator's Y of 96 plus 20, so 254 + 116 = 370.
                    Me.grpSortOrder.Height = 116
                    Me.rdbByDocument.Width = 85
                    Me.rdbByCompany.Width = 85
                    Me.rdbByCompany.Height = 26
                    Me.rdbByObject.Width = 85
                    Me.rdbByObject.Height = 26
                    Me.rdbByDate.Width = 85
                    Me.rdbByOperator.Width = 85
                    Me.lbSearchText.Width = 95
                    Me.lbSearch.Width = 93
                    Me.chbFilter.Width = 93
                    Me.chbOption.Width = 93
                    Me.dgView.Width = 522

                    ' The group starts lower than in other rows because its radio stack is more
                    ' compact, with company and object heights of 26.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 254)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 30)
                    Me.rdbByObject.Location = New Drawing.Point(4, 54)
                    Me.rdbByDate.Location = New Drawing.Point(4, 80)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 96)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' This row has the tallest sort group, because rdbByObject is given 40 px.
                Case TLanguage.laLebanon ' Lebanon
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 92
                    Me.btnCancel.Width = 92
                    Me.btnDeleteDoc.Width = 92
                    Me.grpSortOrder.Width = 98
                    ' 126 + 20 = 146, but with the group at Y 222 its bottom is 368, 2 px higher
                    ' than most rows.
                    Me.grpSortOrder.Height = 146
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 90
                    ' The 40 px height for the object option pushes rdbByDate to 94 and
                    ' rdbByOperator to 126.
                    Me.rdbByObject.Height = 40
                    Me.rdbByDate.Width = 90
                    Me.rdbByDate.Height = 32
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    ' The group is moved up to 222 so that its taller height of 146 still ends
                    ' before the search label at 372.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 222)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 30)
                    Me.rdbByObject.Location = New Drawing.Point(4, 60)
                    Me.rdbByDate.Location = New Drawing.Point(4, 94)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 126)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' This row reuses the first row's radio layout and group position, but with 80 px
                ' options and 86 px buttons at X 530.
                Case TLanguage.Russian, 13 ' Russian
                    Me.Width = 638
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 86
                    Me.btnCancel.Width = 86
                    Me.btnDeleteDoc.Width = 86
                    Me.grpSortOrder.Width = 88
                    ' Height 136 with Y 234 ends at 370. The radio offsets 28, 56, 84 and 116
                    ' match the first row.
                    Me.grpSortOrder.Height = 136
                    Me.rdbByDocument.Width = 80
                    Me.rdbByCompany.Width = 80
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 80
                    Me.rdbByObject.Height = 32
                    Me.rdbByDate.Width = 80
                    Me.rdbByDate.Height = 32
                    Me.rdbByOperator.Width = 80
                    Me.lbSearchText.Width = 90
                    Me.lbSearch.Width = 88
                    Me.chbFilter.Width = 88
                    Me.chbOption.Width = 88
                    Me.dgView.Width = 522

                    Me.grpSortOrder.Location = New Drawing.Point(530, 234)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 56)
                    Me.rdbByDate.Location = New Drawing.Point(4, 84)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 116)
                    ' Buttons at X 530 give 530 + 86 + 22 = 638 for the form width, and the
                    ' group's right edge is 530 + 88 = 618, which is 2 px past 616.
                    Me.btnOK.Location = New Drawing.Point(530, 8)
                    Me.btnCancel.Location = New Drawing.Point(530, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(530, 65)
                    Me.lbSearchText.Location = New Drawing.Point(530, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' Identical in numbers to row 18 further down; the two are kept as separate cases.
                Case 8, 15
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 92
                    Me.btnCancel.Width = 92
                    Me.btnDeleteDoc.Width = 92
                    Me.grpSortOrder.Width = 98
                    ' 104 + 20 = 124 and 246 + 124 = 370.
                    Me.grpSortOrder.Height = 124
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 90
                    Me.rdbByDate.Width = 90
                    Me.rdbByDate.Height = 32
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    Me.grpSortOrder.Location = New Drawing.Point(530, 246)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 60)
                    Me.rdbByDate.Location = New Drawing.Point(4, 72)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 104)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' The only row in this table that gives lbSearchText two lines of height. The
                ' group and label are shifted up to make room.
                Case 14
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 92
                    Me.btnCancel.Width = 92
                    Me.btnDeleteDoc.Width = 92
                    Me.grpSortOrder.Width = 98
                    ' With options at 92 the height is 112, and 245 + 112 ends the group at 357,
                    ' above the label's new top at 360.
                    Me.grpSortOrder.Height = 112
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 90
                    Me.rdbByDate.Width = 90
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    ' A 32 px high label starting at 360 reaches 392, so it extends past
                    ' lbSearch's top at 388.
                    Me.lbSearchText.Height = 32
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    Me.grpSortOrder.Location = New Drawing.Point(530, 245)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 60)
                    Me.rdbByDate.Location = New Drawing.Point(4, 76)
                    ' Only rdbByCompany is made taller, so the later options step by 16 (60, 76,
                    ' 92) instead of 28 to 32.
                    Me.rdbByOperator.Location = New Drawing.Point(4, 92)

                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 360)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' Same radio layout as row 14, but with a one-line search label, so the group sits
                ' at 258: 258 + 112 = 370.
                Case 7
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 92
                    Me.btnCancel.Width = 92
                    Me.btnDeleteDoc.Width = 92
                    Me.grpSortOrder.Width = 98
                    Me.grpSortOrder.Height = 112
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 90
                    Me.rdbByDate.Width = 90
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    Me.grpSortOrder.Location = New Drawing.Point(530, 258)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 60)
                    Me.rdbByDate.Location = New Drawing.Point(4, 76)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 92)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' The widest of the 534-based rows: 534 + 97 + 22 = 653 for the form width and 97
                ' + 6 = 103 for the group width.
                Case 3
                    Me.Width = 653
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 97
                    Me.btnCancel.Width = 97
                    Me.btnDeleteDoc.Width = 97
                    Me.grpSortOrder.Width = 103
                    ' 114 is two more than the usual Operator Y plus 20, and 256 + 114 = 370.
                    Me.grpSortOrder.Height = 114
                    Me.rdbByDocument.Width = 95
                    Me.rdbByCompany.Width = 95
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 95
                    Me.rdbByDate.Width = 95
                    Me.rdbByOperator.Width = 95
                    Me.lbSearchText.Width = 105
                    Me.lbSearch.Width = 103
                    Me.chbFilter.Width = 103
                    Me.chbOption.Width = 103
                    Me.dgView.Width = 522

                    ' The radio steps 28, 60, 76, 92 match rows 14 and 7.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 256)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 60)
                    Me.rdbByDate.Location = New Drawing.Point(4, 76)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 92)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' The numbers duplicate row 8/15 exactly, so a change to one of these rows usually
                ' belongs in the other as well.
                Case 18
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 92
                    Me.btnCancel.Width = 92
                    Me.btnDeleteDoc.Width = 92
                    Me.grpSortOrder.Width = 98
                    Me.grpSortOrder.Height = 124
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByCompany.Height = 32
                    Me.rdbByObject.Width = 90
                    Me.rdbByDate.Width = 90
                    Me.rdbByDate.Height = 32
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    ' Radio offsets 28, 60, 72 and 104 match rows 0/12/16 and 8/15.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 246)
                    Me.rdbByDocument.Location = New Drawing.Point(4, 16)
                    Me.rdbByCompany.Location = New Drawing.Point(4, 28)
                    Me.rdbByObject.Location = New Drawing.Point(4, 60)
                    Me.rdbByDate.Location = New Drawing.Point(4, 72)
                    Me.rdbByOperator.Location = New Drawing.Point(4, 104)

                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' Any language not listed above lands here. This row leaves the radio buttons'
                ' sizes other than width, their locations and the group height at whatever they
                ' were before. The group at Y 270 sits lower than in the listed rows.
                Case Else
                    Me.Width = 638
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 82
                    Me.btnCancel.Width = 82
                    Me.btnDeleteDoc.Width = 82
                    Me.grpSortOrder.Width = 88
                    ' Only radio widths are set here, so the stack keeps its existing vertical
                    ' layout from the form's initial design.
                    Me.rdbByDocument.Width = 80
                    Me.rdbByCompany.Width = 80
                    Me.rdbByObject.Width = 80
                    Me.rdbByDate.Width = 80
                    Me.rdbByOperator.Width = 80
                    Me.lbSearchText.Width = 90
                    Me.lbSearch.Width = 88
                    Me.chbFilter.Width = 88
                    Me.chbOption.Width = 88
                    Me.dgView.Width = 522

                    ' Without a height set here, the group's bottom edge depends on its designed
                    ' height, not on the 370 target used above.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 270)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

            End Select

        Else
            ' The shorter table for non-delivery document types. No row in it touches radio
            ' positions or the group height, so those keep their designed values.
            Select Case m_Config.Language
                Case TLanguage.English ' English
                    ' 530 + 96 + 22 = 648. The buttons start at 530, so the group at 98 is only 2
                    ' px wider than they are.
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 96
                    Me.btnCancel.Width = 96
                    Me.btnDeleteDoc.Width = 96
                    Me.grpSortOrder.Width = 98
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByObject.Width = 90
                    Me.rdbByDate.Width = 90
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    ' Group Y 270 is the default for this table; only row 14 below moves it.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 270)
                    Me.btnOK.Location = New Drawing.Point(530, 8)
                    Me.btnCancel.Location = New Drawing.Point(530, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(530, 65)
                    Me.lbSearchText.Location = New Drawing.Point(530, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)
                ' Same widths as the first row of this table, except that the buttons are 92 at X
                ' 534 instead of 96 at 530, and 534 + 92 + 22 still gives 648.
                Case 11
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 92
                    Me.btnCancel.Width = 92
                    Me.btnDeleteDoc.Width = 92
                    Me.grpSortOrder.Width = 98
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByObject.Width = 90
                    Me.rdbByDate.Width = 90
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    Me.grpSortOrder.Location = New Drawing.Point(530, 270)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

                ' Mirrors row 14 of the delivery table for the search label, with a two-line
                ' lbSearchText moved up to Y 360.
                Case 14
                    Me.Width = 648
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 92
                    Me.btnCancel.Width = 92
                    Me.btnDeleteDoc.Width = 92
                    Me.grpSortOrder.Width = 98
                    Me.rdbByDocument.Width = 90
                    Me.rdbByCompany.Width = 90
                    Me.rdbByObject.Width = 90
                    Me.rdbByDate.Width = 90
                    Me.rdbByOperator.Width = 90
                    Me.lbSearchText.Width = 100
                    ' The label grows to 32 px and so reaches Y 392.
                    Me.lbSearchText.Height = 32
                    Me.lbSearch.Width = 98
                    Me.chbFilter.Width = 98
                    Me.chbOption.Width = 98
                    Me.dgView.Width = 522

                    ' The group is raised 13 px from the table's usual 270 to 257, to keep clear
                    ' of the label that now starts higher.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 257)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 360)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)
                ' The fallback for all other languages in this table. It matches the delivery
                ' table's fallback except for not touching radio heights there either, so both
                ' fallbacks rely on the designed layout for anything not listed.
                Case Else
                    Me.Width = 638
                    Me.ucDateFilter.Width = 522
                    Me.btnOK.Width = 82
                    Me.btnCancel.Width = 82
                    Me.btnDeleteDoc.Width = 82
                    Me.grpSortOrder.Width = 88
                    Me.rdbByDocument.Width = 80
                    Me.rdbByCompany.Width = 80
                    Me.rdbByObject.Width = 80
                    Me.rdbByDate.Width = 80
                    Me.rdbByOperator.Width = 80
                    Me.lbSearchText.Width = 90
                    Me.lbSearch.Width = 88
                    Me.chbFilter.Width = 88
                    Me.chbOption.Width = 88
                    Me.dgView.Width = 522

                    ' 534 + 82 + 22 = 638, and the group's right edge of 618 is 2 px past the
                    ' buttons' right edge of 616.
                    Me.grpSortOrder.Location = New Drawing.Point(530, 270)
                    Me.btnOK.Location = New Drawing.Point(534, 8)
                    Me.btnCancel.Location = New Drawing.Point(534, 36)
                    Me.btnDeleteDoc.Location = New Drawing.Point(534, 65)
                    Me.lbSearchText.Location = New Drawing.Point(534, 372)
                    Me.lbSearch.Location = New Drawing.Point(530, 388)
                    Me.chbFilter.Location = New Drawing.Point(530, 404)
                    Me.chbOption.Location = New Drawing.Point(530, 423)

            End Select
        End If
    End Sub

#End Region

End Class
End Namespace
