''' <summary>
''' The colours of the ZalmenoBox programs, as System.Drawing.Color values.
''' </summary>
Public NotInheritable Class Color
    ''' <summary>
    ''' FromArgb with three arguments makes fully opaque colours, so each field is red, green and
    ''' blue with alpha 255; being Shared ReadOnly, each is built once and cannot be reassigned.
    ''' </summary>
    Public Shared ReadOnly Orange As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 140, 0)
    Public Shared ReadOnly Yellow As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 210, 0)
    Public Shared ReadOnly Green As System.Drawing.Color = System.Drawing.Color.FromArgb(90, 170, 50)
    Public Shared ReadOnly Blue As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 140, 210)
    Public Shared ReadOnly Violet As System.Drawing.Color = System.Drawing.Color.FromArgb(140, 60, 150)
    Public Shared ReadOnly ZalmenoBlue As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 80, 150)
End Class
