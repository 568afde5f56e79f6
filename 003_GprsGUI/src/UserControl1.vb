''' <summary>
''' The term box hosted in the Account drop-down; Form1 reads and fills UCaccountBox.
''' </summary>
Public Class UserControl1

    ''' <summary>
    ''' A key typed in the box comes here for the menu shortcuts. Mono's ToolStripMenuItem casts the
    ''' key's top-level control to Form, and here that is the Account drop-down, so the cast throws:
    ''' such a key is not a shortcut.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Try
            Return MyBase.ProcessCmdKey(msg, keyData)
        Catch ex As InvalidCastException
            Return False
        End Try
    End Function

End Class
