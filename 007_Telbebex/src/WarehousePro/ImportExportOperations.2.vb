Imports System.Data.OleDb
Imports Telbebex.Commons.DataTypesConvertor
Imports Telbebex.Commons.DataTypesConvertor.ConvertDataTypes
Imports Telbebex.Objects
Imports Telbebex.Common.CommonModule

Namespace WarehousePro
Partial Public Class ImportExportOperations
    Inherits Telbebex.Controls.MIForm

    Private LogValid As Boolean = True

    'Required by the Windows Form Designer

#Region "Constructors"
    ''' <summary>
    ''' Leaves dbApplication, config and m_UserName unset and keeps the auditor tab, whatever the
    ''' country.
    ''' </summary>
    Public Sub New()
        ' This call is required by the  Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal dbApp As Telbebex.Data.Database, ByVal currentConfig As Telbebex.Setup.Configuration, ByVal UserName As String)

        ' This call is required by the  Windows Form Designer.
        InitializeComponent()
        m_UserName = UserName
        dbApplication = dbApp
        config = currentConfig
        ' Must follow InitializeComponent, which creates tabImportExport and tbpAuditor. The page
        ' is removed from the tab control rather than hidden, because hiding a TabPage still
        ' leaves its tab header showing.
        If config.Country <> TCountry.Bulgaria Then
            tabImportExport.Controls.Remove(tbpAuditor)
        End If
    End Sub
#End Region

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The datasets are released only on explicit disposal, and only when the designer has
        ' created the components container.
        If disposing AndAlso components IsNot Nothing Then

            If Not IsNothing(dsImportExport) Then
                dsImportExport.Dispose()
            End If
            If Not IsNothing(dsTemp) Then
                dsTemp.Dispose()
            End If
            If Not IsNothing(dtDescription) Then
                dtDescription.Dispose()
            End If

            components.Dispose()
        End If
        ' Runs on every path, including finalization, so the base form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
