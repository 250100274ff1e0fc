' Holds the shared connection to a box. initconnection opens the first box a connector finds and
' subscribes to its error event, closeconnection tears the connection down, and errors reported by
' the box decide whether the connection is closed. Derived classes reach the box through the
' protected qbox field, which is Nothing whenever no connection is open.
#Region "Imports"
Imports zalmeno
Imports zalmeno.QBox
Imports zalmeno.QBox.QBox30
#End Region

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public MustInherit Class QBoxCtrl

#Region "Events"
    Public Event BoxConnectionStateChanged As EventHandler
#End Region

#Region "Class Members"

    Protected qbox As QBox30
    Protected boxConnector As qboxconnector
    Protected dongle As zalmeno.protection.dongle_marx

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' qbox is cleared even if close throws; BoxConnectionStateChanged is raised only when a box
    ''' was open, close succeeded and suspendEvent is False.
    ''' </summary>
    Public overridable Sub closeconnection(ByVal suspendEvent As Boolean)
        Try
            If Not qbox Is Nothing Then
                qbox.close()
                qbox = Nothing
                If suspendEvent = False Then RaiseEvent BoxConnectionStateChanged(Me, New EventArgs)
            End If
        Catch ex As Exception
            qbox = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Any previous box is closed first without an event. An exception while connecting leaves qbox
    ''' as Nothing and returns undefined.
    ''' </summary>
    Public overridable Function initconnection() As enInitResponse
        Try
            closeconnection(True)
            boxConnector = New qboxconnector
            qbox = boxConnector.connectAvailable
            boxConnector = Nothing

            If Not qbox Is Nothing Then
                AddHandler qbox.ErrorOccured, AddressOf qbox_Exception
                Return enInitResponse.qboxFound
            Else
                Return enInitResponse.qboxNotFound
            End If
        Catch ex As Exception
            qbox = Nothing
        End Try
        Return enInitResponse.undefined
    End Function

    Public Overridable Function CmdDeleteAll() As Boolean
        If Not qbox Is Nothing Then Return qbox.issueDeleteAllCommand(False)
    End Function

#End Region

#Region "Private Functions"
    Private Sub LostSoftwareProtection(ByVal sender As Object, ByVal e As EventArgs)
        closeconnection(False)
    End Sub
    Private Sub app_Exception(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        util.log.writeLine("main.app_Exception, " & e.ExceptionObject.ToString)
        closeconnection(False)
    End Sub

    ''' <summary>
    ''' Matches the exception's exact type name, so derived exception types fall to Case Else.
    ''' Timeout and invalid-operation errors close the connection with an event; thread-abort, IO
    ''' and disposed errors are ignored; any other error sends a delete-all command to a testbox and
    ''' is logged a second time.
    ''' </summary>
    Private Sub qbox_Exception(ByVal sender As Object, ByVal e As cQBox.ExceptionEventArgs)
        util.log.writeLine(e.Exception.ToString)
        Select Case e.Exception.GetType.ToString
            Case GetType(TimeoutException).ToString, GetType(InvalidOperationException).ToString
                closeconnection(False)
            Case GetType(Threading.ThreadAbortException).ToString
            Case GetType(IO.IOException).ToString
            Case GetType(ObjectDisposedException).ToString
            Case Else
                If Not qbox Is Nothing Then
                    If qbox.functionType = QBoxFunctionType.testbox Then
                        qbox.issueDeleteAllCommand(True)
                    End If
                End If
                util.log.writeLine(e.Exception.ToString)
        End Select
    End Sub

#End Region

End Class
