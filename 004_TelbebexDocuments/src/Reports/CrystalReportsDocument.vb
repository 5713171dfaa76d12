Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup

Namespace Global.Telbebex.Reports.CrystalReports

    ''' <summary>
    ''' A Crystal Reports layout (.rpt) loaded into the report engine, with the print data set as its
    ''' data source. Printing, streams for e-mail and the document details go through the engine.
    ''' </summary>
    Public Class CrystalReportsDocument
        Implements IDisposable

        Public Structure CrystalDocumentsDetails
            Public Caption As String
            Public Description As String
            Public Type As String
            Public FilePath As String
            Public Country As String
            Public VisualStyle As TDocStyles
            Public Author As String
        End Structure

        Private m_filePath As String
        Private m_report As ReportDocument
        Private disposedValue As Boolean = False

        ''' <summary>Loads the layout only, to read its details.</summary>
        Public Sub New(ByVal filePath As String)
            m_filePath = filePath
            m_report = New ReportDocument()
            m_report.Load(filePath)
        End Sub

        ''' <summary>Loads the layout and gives it the print data.</summary>
        Public Sub New(ByVal filePath As String, ByVal sourceDataSet As DataSet, ByVal config As Configuration)
            Me.New(filePath)
            m_report.SetDataSource(sourceDataSet)
        End Sub

        Public ReadOnly Property ReportDocument() As ReportDocument
            Get
                Return m_report
            End Get
        End Property

        ''' <summary>Prints all pages; an empty printer name means the default printer.</summary>
        Public Sub PrintDocument(ByVal printerName As String, ByVal copies As Integer)
            m_report.PrintOptions.PrinterName = printerName
            m_report.PrintToPrinter(copies, True, 0, 0)
        End Sub

        ''' <summary>The document as PDF, for e-mail.</summary>
        Public Function ToStream() As Stream
            Return m_report.ExportToStream(ExportFormatType.PortableDocFormat)
        End Function

        ''' <summary>
        ''' The details stored in the layout's summary: title as caption, subject as group, comments as
        ''' description, keywords as the countries it is meant for, and the author.
        ''' </summary>
        Public Function GetCrystalDocumentDetails() As CrystalDocumentsDetails
            Dim details As New CrystalDocumentsDetails()
            With m_report.SummaryInfo
                details.Caption = .ReportTitle
                details.Type = .ReportSubject
                details.Description = .ReportComments
                details.Country = .KeywordsInReport
                details.Author = .ReportAuthor
            End With
            details.FilePath = Path.GetFileName(m_filePath)
            details.VisualStyle = TDocStyles.Classic
            Return details
        End Function

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing AndAlso m_report IsNot Nothing Then
                    m_report.Close()
                    m_report.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
