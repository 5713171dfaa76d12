Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Operations

    ''' <summary>
    ''' Production, recipes, price rules and the recalculation of purchase prices in the main window: one menu entry
    ''' per job, each opening its form on the main window's databases and configuration as an MDI child; the
    ''' recalculations (the administration entries of the program) run on confirmation.
    ''' </summary>
    Public Module ProductionJobs

        ''' <summary>Adds the "Production" menu with these jobs to the main window.</summary>
        Public Function AddProductionJobs(ByVal main As MainForm) As ToolStripMenuItem
            ' Created and appended to the main window's menu strip before the jobs fill it. Each
            ' call appends another Production menu.
            Dim menu As New ToolStripMenuItem("&Production")
            main.MainMenuStrip.Items.Add(menu)

            ' The factories are lambdas, so each model and form is built only when its lambda is
            ' called. They use main's DatabaseApplication, DatabaseReplication and Config as they
            ' are at that moment, and each call makes a new model.
            main.AddJob(menu, "Production", Function() New ProductionStandardForm(New ProductionStandard(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            main.AddJob(menu, "Complex production", Function() New ProductionComplexForm(New ProductionComplex(main.DatabaseApplication, main.DatabaseReplication, main.Config)))
            ' The custom production, recipe and price-rule forms take the databases and
            ' configuration directly, without a model object.
            main.AddJob(menu, "Custom production", Function() New ProductionCustomForm(main.DatabaseApplication, main.DatabaseReplication, main.Config))
            menu.DropDownItems.Add(New ToolStripSeparator)
            main.AddJob(menu, "Recipes", Function() New RecipeForm(main.DatabaseApplication, main.DatabaseReplication, main.Config))
            main.AddJob(menu, "Complex recipes", Function() New RecipeComplexForm(main.DatabaseApplication, main.DatabaseReplication, main.Config))
            main.AddJob(menu, "Price rules", Function() New PriceRules.PriceRulesForm(main.DatabaseApplication, main.DatabaseReplication, main.Config))
            menu.DropDownItems.Add(New ToolStripSeparator)
            ' The recalculations are plain menu items and open no form. Each one hands its step to
            ' Recalculate, which does the confirmation, the busy state and the error handling.
            menu.DropDownItems.Add("Recalculate purchase prices", Nothing,
                                   Sub() Recalculate(main, Sub(recalc) recalc.RecalculateAllItems()))
            menu.DropDownItems.Add("Recalculate purchase prices of a delivery...", Nothing, Sub() RecalculateDelivery(main))
            menu.DropDownItems.Add("Recalculate product cost in recipes", Nothing,
                                   Sub() Recalculate(main, Sub(recalc) recalc.RecalculateRecipes(Nothing)))
            menu.DropDownItems.Add("Recalculate production cost", Nothing,
                                   Sub() Recalculate(main, Sub(recalc) recalc.RecalculateStandartProductionCost()))
            menu.DropDownItems.Add("Recalculate complex production cost", Nothing,
                                   Sub() Recalculate(main, Sub(recalc) recalc.RecalculateComplexProductionCost()))
            menu.DropDownItems.Add(New ToolStripSeparator)
            menu.DropDownItems.Add("Revaluation...", Nothing, Sub() Revaluate(main))
            ' Works on the document window that is active, not on the database.
            menu.DropDownItems.Add("Revaluation of the open document...", Nothing, Sub() RevaluateDocument(main))
            Return menu
        End Function

        ''' <summary>Runs a recalculation on the main window's database once the user confirms it.</summary>
        Private Sub Recalculate(ByVal main As MainForm, ByVal run As Action(Of RecalculatePriceIn))
            ' Opens the databases only when none are open. If opening fails, nothing more happens
            ' here.
            If main.DatabaseApplication Is Nothing AndAlso Not main.OpenDatabases() Then Return
            If MIMessageBox.Show(Dictionary.GetResource("strConfirmRecalculatePriceIn"), Dictionary.GetResource("strRecalculatePriceIn"),
                                 MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) <> MIMessageBox.DialogResult.Yes Then Return
            ' Busy(False) sits in Finally, so the busy state is reset even when the recalculation
            ' throws. Finished runs only after run returns normally. An exception goes to
            ' ErrorReport instead of the success message.
            Busy(True)
            Try
                ' A new RecalculatePriceIn per call; run decides which of its recalculations
                ' executes.
                run(New RecalculatePriceIn(main.DatabaseApplication, main.Config))
                Finished()
            Catch ex As Exception
                ErrorReport.ShowError(ex, "ProductionJobs.Recalculate", String.Empty)
            Finally
                Busy(False)
            End Try
        End Sub

        ''' <summary>Recalculates the purchase prices from a delivery the user chooses (the chooser asks to confirm).</summary>
        Private Sub RecalculateDelivery(ByVal main As MainForm)
            If main.DatabaseApplication Is Nothing AndAlso Not main.OpenDatabases() Then Return
            Using chooser As New ChooseDocumentForm(main.DatabaseApplication, main.DatabaseReplication, main.Config)
                ' The chooser lists documents for a purchase-price recalculation. The number
                ' picked is used as a Delivery document number.
                chooser.ChosenDocumentType = DocumentType.RecalculatePriceIn
                If chooser.ShowDialog(main) <> DialogResult.OK Then Return
                Busy(True)
                Try
                    ' Call is needed because a Visual Basic statement cannot start with New.
                    Call New RecalculatePriceIn(main.DatabaseApplication, main.Config).RecalculateDocument(TOperType.Delivery, CInt(chooser.SelectedDocNumber))
                    Finished()
                Catch ex As Exception
                    ErrorReport.ShowError(ex, "ProductionJobs.RecalculateDelivery", String.Empty)
                Finally
                    Busy(False)
                End Try
            End Using
        End Sub

        ''' <summary>Revalues the goods' prices in the database (all groups) as the user asks in RevaluationForm.</summary>
        Private Sub Revaluate(ByVal main As MainForm)
            If main.DatabaseApplication Is Nothing AndAlso Not main.OpenDatabases() Then Return
            ' Eleven price columns of the goods. The dialog defaults the target to the last one
            ' (PriceOut10) and the source to the first (PriceIn).
            Using dialog As New RevaluationForm({"PriceIn", "PriceOut1", "PriceOut2", "PriceOut3", "PriceOut4", "PriceOut5", "PriceOut6", "PriceOut7", "PriceOut8", "PriceOut9", "PriceOut10"})
                If dialog.ShowDialog(main) <> DialogResult.OK Then Return
                ' CDbl relies on RevaluationForm refusing OK while Value is not numeric.
                Call New Revaluation(main.DatabaseApplication, main.Config).RevaluatePricesInDatabase(dialog.TargetPrice, dialog.SourcePrice, dialog.Revaluation, CDbl(dialog.Value),
                                                                                                     New TGroupResult With {.Code = String.Empty}, True, 0)
                Finished()
            End Using
        End Sub

        ''' <summary>Revalues the prices of the rows of the document open in the main window (OperationsForm.Revaluate).</summary>
        Private Sub RevaluateDocument(ByVal main As MainForm)
            ' Runs only when the active MDI child is an OperationsForm; any other window, or none,
            ' makes the entry do nothing.
            Dim document As OperationsForm = TryCast(main.ActiveMdiChild, OperationsForm)
            If document Is Nothing Then Return
            ' With only these two columns, the defaults are target PriceOut and source PriceIn.
            Using dialog As New RevaluationForm({"PriceIn", "PriceOut"})
                ' Value is passed on as text; the dialog's closing check has already found it
                ' numeric.
                If dialog.ShowDialog(main) = DialogResult.OK Then document.Revaluate(dialog.TargetPrice, dialog.SourcePrice, dialog.Revaluation, dialog.Value, Nothing, Nothing)
            End Using
        End Sub

        ''' <summary>Tells the user the recalculation is done.</summary>
        Private Sub Finished()
            ' The same success message serves the recalculations and the database revaluation.
            MIMessageBox.Show(Dictionary.GetResource("strFinishSuccess"), Dictionary.GetResource("strRecalculatePriceIn"),
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
        End Sub

    End Module

End Namespace
