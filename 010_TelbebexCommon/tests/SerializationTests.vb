Imports System.IO
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Xunit

Namespace Common

    Public Class SerializationTests

        <Fact>
        Public Sub SavedFormStateIsRestoredByControlName()
            ' A fresh folder under the temp path for each run, removed in Finally, keeps state
            ' saved by earlier runs out of the restore.
            Dim folder As String = Path.Combine(Path.GetTempPath(), "telbebex-tests-" & Guid.NewGuid().ToString("N"))
            Serialization.SerializationFolder = folder
            Serialization.DatabaseName = "warehouse"
            ' The saved file's path is built from these settings as folder, DatabaseName,
            ' SerializationIndex and file name, which gives folder\warehouse\3\NoteForm.dat as the
            ' File.Exists check shows.
            Serialization.SerializationIndex = 3
            Try
                ' The grid's Tag holds a Hashtable, which comes back as a Hashtable with the same
                ' Single values.
                Dim weights As New Hashtable From {{"GoodName", 120.0F}, {"Qtty", 40.0F}}
                Using note As New TextBox With {.Name = "tbNote", .Text = "Deliver before noon"},
                      keep As New CheckBox With {.Name = "chbKeepNote", .Checked = True},
                      grid As New DataGridView With {.Name = "dgView", .Tag = weights},
                      combo As New ComboBox With {.Name = "cmbOperation"}
                    combo.Items.AddRange(New Object() {"Sale", "Delivery", "Transfer"})
                    combo.SelectedIndex = 2
                    ' TouchScreenNewForm puts the locked object ID first and new unnamed Buttons that only
                    ' carry a Tag last.
                    Serialization.Save("NoteForm.dat", 42, note, keep, grid, combo, New Button With {.Tag = "Permanent note"})
                End Using

                ' NoteForm restores its controls in another order than it saves them.
                Using note As New TextBox With {.Name = "tbNote"},
                      keep As New CheckBox With {.Name = "chbKeepNote"},
                      grid As New DataGridView With {.Name = "dgView"},
                      combo As New ComboBox With {.Name = "cmbOperation"},
                      noteCarrier As New Button
                    ' The same items are loaded before Restore because the saved SelectedIndex 2
                    ' can only be set on a combo with at least three items.
                    combo.Items.AddRange(New Object() {"Sale", "Delivery", "Transfer"})
                    ' The named controls are matched by Name, and the unnamed Button gets the Tag
                    ' saved from the unnamed Button.
                    Serialization.Restore("NoteForm.dat", keep, combo, note, grid, noteCarrier)
                    Assert.Equal("Deliver before noon", note.Text)
                    Assert.True(keep.Checked)
                    Assert.Equal(2, combo.SelectedIndex)
                    Dim restored As Hashtable = Assert.IsType(Of Hashtable)(grid.Tag)
                    Assert.Equal(120.0F, restored("GoodName"))
                    Assert.Equal("Permanent note", noteCarrier.Tag)
                End Using
                Assert.True(File.Exists(Path.Combine(folder, "warehouse", "3", "NoteForm.dat")))

                ' After Delete the file is gone, and Restore of a missing file leaves the control
                ' as it was without throwing.
                Serialization.Delete("NoteForm.dat")
                Using note As New TextBox With {.Name = "tbNote", .Text = "unchanged"}
                    Serialization.Restore("NoteForm.dat", note)
                    Assert.Equal("unchanged", note.Text)
                End Using
            Finally
                If Directory.Exists(folder) Then Directory.Delete(folder, True)
            End Try
        End Sub

    End Class

End Namespace
