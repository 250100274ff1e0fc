Namespace Global.zalmeno.forms

    ''' <summary>
    ''' The button layout of a message; MessageManager shows its value as the message's source.
    ''' </summary>
    Public Enum MessageBoxExLayout
        BtnOK
    End Enum

End Namespace
