Namespace Common

    ''' <summary>
    ''' The calls from the forms of the program back to its main window. The main window sets each of
    ''' them to its own handler when it starts; the forms invoke them.
    ''' </summary>
    Public Module Delegates

        ''' <summary>Shows a text in the status bar of the main window (an empty text clears it).</summary>
        Public SetMDIStatus As Action(Of String)

        ''' <summary>Shows the progress of a long job in the main window, in percent; -1 hides it.</summary>
        Public SetMDIPercent As Action(Of Double)

        ''' <summary>Shows the name of the chosen object (store) in the main window.</summary>
        Public SetMDIObject As Action(Of String)

        ''' <summary>Opens a new operation filled from a report or price rule result.</summary>
        Public CreateOperationFromReportResult As Action(Of CommonModule.ReportsResultStructure)

        ''' <summary>Opens the automatic request for the given object, operator and items.</summary>
        Public AutomaticRequest As Action(Of Integer, Integer, DataTable)

        ''' <summary>Opens the input control of a saved document (its number and operation type): a delivery saved with
        ''' inbound control asked for.</summary>
        Public AutomaticInboundControl As Action(Of Integer, CommonModule.TOperType)

        ''' <summary>Tells the main window that the touch screen is shown (True) or closed (False).</summary>
        Public ShowTouchScreen As Action(Of Boolean)

        ''' <summary>Shows or hides the toolbar of the main window as Configuration.ShowToolbar now says.</summary>
        Public ToolBarVisibility As Action

        ''' <summary>Tells the main window that closing a form (and the change of database or exit that
        ''' asked for it) was cancelled.</summary>
        Public ExitChangeBase As Action(Of Boolean)

        ''' <summary>Asks for another user to log in.</summary>
        Public ActiveUserChange As Action

        ''' <summary>
        ''' Logs in the user with the given password without asking; True when the password belongs to a
        ''' user. The touch screen calls it with (True, password, False) to change the operator and with
        ''' (True, password, True) to check the password for its settings.
        ''' </summary>
        Public ActiveUserChangeWithPassword As Func(Of Boolean, String, Boolean, Boolean)

    End Module

End Namespace
