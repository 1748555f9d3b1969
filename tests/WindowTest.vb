Imports Data_Loader

''' <summary>
''' A test of the main window: after it, the window it opened is closed and the instrument unplugged.
''' </summary>
Public MustInherit Class WindowTest
    Implements IDisposable

    Friend form As frmMain

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Ui.Close(form)
        Ui.Unplug()
    End Sub
End Class
