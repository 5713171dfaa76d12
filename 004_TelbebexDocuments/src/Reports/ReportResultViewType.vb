Namespace Global.Telbebex.Reports.BaseClasses

    ''' <summary>How the result of a user report is shown: as text (a grid) or through a Crystal layout.</summary>
    Public Enum ReportResultViewType
        Txt = 0
        Rep = 1
    End Enum

End Namespace
