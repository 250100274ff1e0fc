' Turns a message code into resource text, buttons and icon, and shows it in a standard message
' box. ShowMessage calls GetMessage for the code. It then fills the text with caller data, or
' falls back to a generic unhandled-error text when the lookup yields empty text. Finally it tags
' the title with the numeric code and a source ID. GetMessage builds a fresh MessageBoxData on
' each call, so no state is shared between calls.
Imports System.Windows.Forms

Public Class MessageManager

    ''' <summary>
    ''' The numeric values matter: ShowMessage prints CInt(code) in the title, so changing a value
    ''' changes what the user sees. An integer with no member here (2018, for one) can still be cast
    ''' to this type and reaches Case Else.
    ''' </summary>
    Public Enum MessageCode
        msgUnexpected = 1000

        msgError2001 = 2001
        msgError2002 = 2002
        msgError2003 = 2003
        msgError2004 = 2004
        msgError2005 = 2005
        msgError2006 = 2006
        msgError2007 = 2007
        msgError2008 = 2008
        msgError2009 = 2009
        msgError2010 = 2010
        msgError2011 = 2011
        msgError2012 = 2012
        msgError2013 = 2013
        msgError2014 = 2014
        msgError2015 = 2015
        msgError2016 = 2016
        msgError2017 = 2017
        msgError2019 = 2019
        msgError2020 = 2020
        msgError2021 = 2021
        msgError2022 = 2022
        msgError2023 = 2023
        msgError2024 = 2024
        msgError2025 = 2025
        msgError2026 = 2026
        msgError2027 = 2027
        msgError2028 = 2028

        msgError3001 = 3001
        msgError3002 = 3002
        msgError3003 = 3003
        msgError3004 = 3004
        msgError3005 = 3005
        msgError3006 = 3006
        msgError3007 = 3007
        msgError3008 = 3008
        msgError3009 = 3009
        msgError3010 = 3010
        msgError3011 = 3011
        msgError3012 = 3012
        msgError3013 = 3013
        msgError3014 = 3014
    End Enum

    ''' <summary>
    ''' Holds the three arguments MessageBox.Show needs. Until GetMessage assigns them, Text is
    ''' Nothing and the enums hold their zero values.
    ''' </summary>
    Public Class MessageBoxData
        Private _message As String
        Private _messageButtons As MessageBoxButtons
        Private _messageIcon As MessageBoxIcon

        Public Property Text() As String
            Get
                Return _message
            End Get
            Set(ByVal value As String)
                _message = value
            End Set
        End Property
        Public Property Buttons() As MessageBoxButtons
            Get
                Return _messageButtons
            End Get
            Set(ByVal value As MessageBoxButtons)
                _messageButtons = value
            End Set
        End Property
        Public Property Icon() As MessageBoxIcon
            Get
                Return _messageIcon
            End Get
            Set(ByVal value As MessageBoxIcon)
                _messageIcon = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Every branch, Case Else included, sets OK as the only button. The only icon other than
    ''' Exclamation is Information for 2028. Some codes join two resource strings with a line break.
    ''' Several codes share one text.
    ''' </summary>
    Public Function GetMessage(ByVal code As MessageCode) As MessageBoxData
        Dim data As New MessageBoxData
        Select Case code

            Case MessageCode.msgUnexpected
                data.Text = My.Resources.msgerror_UnexpectedException
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation


            Case MessageCode.msgError2001
                data.Text = My.Resources.msgerror_2001
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2002
                data.Text = My.Resources.msgerror_2002
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2003
                data.Text = My.Resources.msgerror_2003
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2004
                data.Text = My.Resources.msgerror_2004
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2005
                data.Text = My.Resources.msgerror_2005
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2006
                data.Text = My.Resources.msgerror_2006
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2007
                data.Text = My.Resources.msgerror_2007
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2008
                data.Text = My.Resources.msgerror_2008
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2009
                data.Text = My.Resources.msgerror_2009
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2010
                data.Text = My.Resources.msgerror_2010
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2011
                data.Text = My.Resources.msgerror_2011
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2012
                ' Codes 2012, 2013, 2014, 2016 and 2017 all put the msgerror_2011 text first, then
                ' their own text on a new line.
                data.Text = My.Resources.msgerror_2011 & vbNewLine & _
                            My.Resources.msgerror_2012
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2013
                data.Text = My.Resources.msgerror_2011 & vbNewLine & _
                            My.Resources.msgerror_2013
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2014
                data.Text = My.Resources.msgerror_2011 & vbNewLine & _
                            My.Resources.msgerror_2014
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2015
                data.Text = My.Resources.msgerror_2015
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2016
                data.Text = My.Resources.msgerror_2011 & vbNewLine & _
                            My.Resources.msgerror_2016
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2017
                data.Text = My.Resources.msgerror_2011 & vbNewLine & _
                            My.Resources.msgerror_2017
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2019
                data.Text = My.Resources.msgerror_2019
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2020
                data.Text = My.Resources.msgerror_2020
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2021
                ' Here the order is reversed compared with 2012-2017: the code's own text comes
                ' first, followed by msgerror_2007. Code 2027 is built the same way.
                data.Text = My.Resources.msgerror_2021 & vbNewLine & _
                            My.Resources.msgerror_2007
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2022
                data.Text = My.Resources.msgerror_2022
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2023
                data.Text = My.Resources.msgerror_2023
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2024
                data.Text = My.Resources.msgerror_2024
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2025
                data.Text = My.Resources.msgerror_2025
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2026
                ' Starts with the general unexpected-exception text, so 2026 reads as a special
                ' case of that message.
                data.Text = My.Resources.msgerror_UnexpectedException & vbNewLine & _
                            My.Resources.msgerror_2026
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2027
                data.Text = My.Resources.msgerror_2027 & vbNewLine & _
                            My.Resources.msgerror_2007
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            Case MessageCode.msgError2028
                data.Text = My.Resources.msgerror_2028
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Information

            Case MessageCode.msgError3001
                data.Text = My.Resources.msgerror_3001
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            ' A range match that takes every value from 3002 to 3011 inclusive, including any
            ' integer cast into that span. All of them show the single msgerror_service text.
            Case MessageCode.msgError3002 To MessageCode.msgError3011
                data.Text = My.Resources.msgerror_service
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            ' These three codes share one text; the title bracket still tells them apart by
            ' number.
            Case MessageCode.msgError3012, MessageCode.msgError3013, MessageCode.msgError3014
                data.Text = My.Resources.msgerror_3012
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
            ' The empty text is a signal: ShowMessage tests its length and builds the
            ' unhandled-error message instead.
            Case Else
                data.Text = ""
                data.Buttons = MessageBoxButtons.OK
                data.Icon = MessageBoxIcon.Exclamation
        End Select
        Return data
    End Function

    ''' <summary>
    ''' Show a message box
    ''' </summary>
    ''' <param name="title">Application title</param>
    ''' <param name="code">Message code</param>
    ''' <param name="sourceID">Message module code</param>
    Public Function ShowMessage(ByVal code As MessageCode, _
                                Optional ByVal title As String = "", _
                                Optional ByVal data1 As String = "", _
                                Optional ByVal data2 As String = "", _
                                Optional ByVal sourceID As Integer = 0, _
                                Optional ByVal comment As String = "") As DialogResult
        ' The returned object is new for this call, so editing its Text below does not affect
        ' later lookups.
        Dim data As MessageBoxData = GetMessage(code)
        If data.Text.Length > 0 Then
            If code <> MessageCode.msgUnexpected Then
                ' $1 is replaced before $2. For "File $1 failed ($2)" with data1 "a.txt" and data2
                ' "5", the result is "File a.txt failed (5)". Omitted data removes the
                ' placeholder, since the defaults are empty. A "$2" inside data1 is also replaced,
                ' because the second Replace runs on the already-substituted text.
                data.Text = Replace(Replace(data.Text, "$1", data1), "$2", data2)
            Else
                ' The unexpected-error text gets no placeholder substitution. data1 goes on its
                ' own line and data2 is not shown.
                data.Text &= vbNewLine & data1
            End If
        Else
            ' Unknown codes still show something useful. data1 and data2 appear on one line after
            ' the fallback text, separated by two spaces.
            data.Text = My.Resources.msgerror_Unhandled & vbNewLine & data1 & "  " & data2
        End If
        ' The default empty title falls back to the application title. A non-empty caller title is
        ' kept as given.
        If title.Length = 0 Then
            title = My.Resources.ApplicationTitle
        End If
        ' For code msgError2005 with sourceID 12, the title ends in " [2005-12]". With the default
        ' sourceID it ends in " [2005-0]".
        title &= " [" & CInt(code).ToString & "-" & sourceID.ToString & "]"

        ' Returns whichever DialogResult MessageBox.Show reports for the button set chosen by
        ' GetMessage.
        Return MessageBox.Show(data.Text, title, data.Buttons, data.Icon)

    End Function

End Class
