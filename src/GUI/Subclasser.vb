Namespace GUI
''' <summary>
''' Listens to the messages of a window it is attached to with AssignHandle. PostEventHappened is
''' raised after the window has handled each message.
''' </summary>
Friend Class Subclasser
    Inherits NativeWindow

    Friend Event PostEventHappened(ByRef m As Message)

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        RaiseEvent PostEventHappened(m)
    End Sub
End Class
End Namespace
