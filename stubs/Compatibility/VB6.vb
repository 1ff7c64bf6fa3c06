' Stand-in for Microsoft.VisualBasic.Compatibility (VB6 namespace): only the members SYTEBEX calls.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>A list entry that carries a number beside its text and shows the text.</summary>
    Public Class ListBoxItem
        Public ItemString As String
        Public ItemData As Integer

        Public Sub New(ByVal ItemString As String, ByVal ItemData As Integer)
            Me.ItemString = ItemString
            Me.ItemData = ItemData
        End Sub

        Public Overrides Function ToString() As String
            Return ItemString
        End Function
    End Class

    Public NotInheritable Class Support
        ''' <summary>Hands the keys to WinForms, waiting for them to be processed when Wait is set.</summary>
        Public Shared Sub SendKeys(ByVal Keys As String, Optional ByVal Wait As Boolean = False)
            If Wait Then
                System.Windows.Forms.SendKeys.SendWait(Keys)
            Else
                System.Windows.Forms.SendKeys.Send(Keys)
            End If
        End Sub
    End Class

    Public Enum MouseButtonConstants
        LeftButton = 1
    End Enum

End Namespace
