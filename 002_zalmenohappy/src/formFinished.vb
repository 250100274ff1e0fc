''' <summary>
''' Shows the closing page of the assistant and lets the user preview or print a one-page info sheet
''' built from the programs in Main.qBox, or leave the form through restart and end links. The
''' preview and print handlers each build their own PrintDocument with the same margins and attach
''' doc_PrintPage, which draws the whole sheet from the margin positions downward. The restart and
''' end links only set DialogResult, so the form closes and the caller decides what follows. On load
''' the layout, the visibility of the extra link pair and the website link depend on whether the
''' enduser program type is enabled.
''' </summary>
Public Class formFinished

    Private Sub linkPrintPreview_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkPrintPreview.LinkClicked

        Dim panelConnecting As New PanelEx
        Dim pnlPrintPreviewControl As New Panel
        Dim ppCtrl As New PrintPreviewControl

        Dim doc As New System.Drawing.Printing.PrintDocument
        doc.DocumentName = My.Resources.InfoSheet
        ' Standard-Margins setzen: 0.5 Zoll
        doc.DefaultPageSettings.Margins = New Printing.Margins(50, 50, 50, 50)
        ' Druckseite angeben
        AddHandler doc.PrintPage, AddressOf doc_PrintPage

        ' With AutoZoom off, the fixed Zoom of 0.5 shows the page at half size and relies on the
        ' scrolling container instead of shrinking the page to fit.
        ppCtrl.AutoZoom = False
        ppCtrl.Document = doc
        ppCtrl.Dock = DockStyle.Fill
        ppCtrl.UseAntiAlias = True
        ppCtrl.Zoom = 0.5

        pnlPrintPreviewControl.Dock = DockStyle.Fill
        pnlPrintPreviewControl.Controls.Add(ppCtrl)
        pnlPrintPreviewControl.Padding = New Padding(5, 0, 5, 5)


        Dim lblPrintPreview As New Label
        lblPrintPreview.AutoSize = True
        lblPrintPreview.Dock = DockStyle.Top
        lblPrintPreview.Font = New Font("Tahoma", 11, FontStyle.Regular, GraphicsUnit.Point, 0)
        lblPrintPreview.Location = New Point(6, 5)
        lblPrintPreview.Name = "lblppv"
        lblPrintPreview.Padding = New Padding(0, 0, 0, 7)
        lblPrintPreview.Size = New System.Drawing.Size(103, 25)
        lblPrintPreview.TabIndex = 0
        lblPrintPreview.Text = My.Resources.PrintPreview


        panelConnecting.AutoScroll = True
        panelConnecting.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        panelConnecting.BackColor2 = System.Drawing.Color.White
        panelConnecting.BorderColor = System.Drawing.Color.SlateGray
        panelConnecting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        panelConnecting.Controls.Add(pnlPrintPreviewControl)
        ' Docking is laid out from the last-added control, so the label claims the top strip first
        ' and the preview panel fills what remains.
        panelConnecting.Controls.Add(lblPrintPreview)
        panelConnecting.Curvature = 3
        panelConnecting.CurveMode = System.Windows.Forms.CornerCurveMode.Round
        panelConnecting.Dock = System.Windows.Forms.DockStyle.Top
        panelConnecting.GradientMode = System.Windows.Forms.LinearGradientMode.Vertical
        panelConnecting.Location = New System.Drawing.Point(0, 0)
        panelConnecting.Name = "panelConnecting"
        panelConnecting.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)

        ' The height is panelMain's inner height, its height minus top and bottom padding, so the
        ' preview fills the main area vertically.
        panelConnecting.Size = New Size(358, panelMain.Height - panelMain.Padding.Top - panelMain.Padding.Bottom)
        panelConnecting.TabIndex = 2

        ' Whatever panelMain showed before is removed and replaced by the preview panel.
        panelMain.Controls.Clear()
        panelMain.Controls.Add(panelConnecting)

    End Sub

    Private Sub doc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The sender is the PrintDocument that raised PrintPage, so the page size and margins
        ' match the document being previewed or printed.
        Dim document As System.Drawing.Printing.PrintDocument = sender
        Dim gfx As Graphics = e.Graphics
        Dim font As Font
        Dim bounds As RectangleF = document.DefaultPageSettings.PrintableArea
        Dim myMargins As Printing.Margins = document.DefaultPageSettings.Margins
        Dim left As Single
        Dim top As Single
        Dim titleFont As New Font(FontFamily.GenericSansSerif, 18, FontStyle.Regular, GraphicsUnit.Point)

        'Druck startet links oben am Rand
        left = myMargins.Left
        top = myMargins.Top

        'Infosheet
        gfx.DrawString(My.Resources.InfoSheet, titleFont, Brushes.Black, left, top)
        ' Advancing only here places the timestamp and the box name on the same line, with the
        ' name at the left and the time at the right.
        top += 40

        '*****************************************
        'Startdatum
        font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular, GraphicsUnit.Point)
        ' The text is right-aligned against the right margin: page width minus measured text width
        ' minus right margin, e.g. 850 - 150 - 50 = 650.
        left = document.DefaultPageSettings.Bounds.Width - gfx.MeasureString(My.Computer.Clock.LocalTime.ToString, font).Width - myMargins.Right
        gfx.DrawString(My.Computer.Clock.LocalTime.ToString, font, Brushes.Black, left, top) 'Startzeit mit lokaler Zeitzone

        '*****************************************
        'QBox Name
        font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Regular, GraphicsUnit.Point)
        left = myMargins.Left
        gfx.DrawString(Main.qBox.Name, font, Brushes.Black, left, top)


        top += 50
        ' Program entries are indented 20 units from the left margin; the indent is removed again
        ' after the loop.
        left += 20
        For index As Integer = 0 To Main.qBox.data.programCount - 1
            Dim prg = Main.qBox.data.program(index)
            '*****************************************
            'Programmname
            font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold, GraphicsUnit.Point)
            ' Programs are labelled by letter from their index, so index 0 gives "A" and index 2
            ' gives "C".
            gfx.DrawString(My.Resources.ProgramText & " " & Chr(AscW("A") + index), font, Brushes.Black, left, top)
            ' A 12-point bold heading advances top by 24 before the comment lines.
            top += font.SizeInPoints * 2


            '*****************************************
            'Line1 (MetaData)
            font = New Font(FontFamily.GenericSansSerif, 11, FontStyle.Regular, GraphicsUnit.Point)
            gfx.DrawString(prg.metaData.comment1, font, Brushes.Black, left, top) 'Line1 (MetaData)
            ' Each comment line advances by its measured height plus the font's point size, so an
            ' empty comment still leaves an 11-unit gap.
            top += font.SizeInPoints + gfx.MeasureString(prg.metaData.comment1, font).Height

            '*****************************************
            'Line2 (MetaData)
            gfx.DrawString(prg.metaData.comment2, font, Brushes.Black, left, top) 'Line2 (MetaData)
            top += font.SizeInPoints + gfx.MeasureString(prg.metaData.comment2, font).Height

            ' An extra gap of twice the font size, 22 for 11 point, separates one program from the
            ' next.
            top += font.SizeInPoints * 2
        Next
        left -= 20

        'Ab hier ganz links
        ' Print footer last...
        ' 1. Footer: Margins abziehen...
        top = document.DefaultPageSettings.Bounds.Height - (myMargins.Bottom)


        ' The footer starts at the bottom margin line, i.e. page height minus bottom margin,
        ' whatever height the program list reached.
        font = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point)
        gfx.DrawString("ZalmenoBox Assistent " & Application.ProductVersion & ", © 2009 Example Vendor GmbH", font, Brushes.Black, left, top)
        ' The website text is right-aligned by the same width calculation used for the timestamp.
        left = document.DefaultPageSettings.Bounds.Width - gfx.MeasureString("www.vendor.example", font).Width - myMargins.Right
        gfx.DrawString("www.vendor.example", font, Brushes.Black, left, top)

        ' Only one page is ever produced; entries that run below the footer are not carried to a
        ' further page.
        e.HasMorePages = False
    End Sub

    Private Sub linkPrint_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkPrint.LinkClicked

        Dim doc As New System.Drawing.Printing.PrintDocument
        ' The same half-inch margins as the preview.
        doc.DefaultPageSettings.Margins = New Printing.Margins(50, 50, 50, 50)
        AddHandler doc.PrintPage, AddressOf doc_PrintPage

        Dim prtDlg As New PrintDialog()
        prtDlg.Document = doc

        ' Printing happens only when the dialog returns OK; cancelling prints nothing.
        If prtDlg.ShowDialog() = DialogResult.OK Then
            prtDlg.Document.Print()
        End If
    End Sub

    Private Sub linkRestart_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkRestart.LinkClicked, linkRestart1.LinkClicked
        ' Both restart links set Retry, which closes the form so the caller can react to that
        ' result.
        Me.DialogResult = System.Windows.Forms.DialogResult.Retry
    End Sub

    Private Sub linkEnd_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkEnd.LinkClicked, linkEnd1.LinkClicked
        ' Both end links set Yes, which closes the form and tells the caller to finish.
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub formFinished_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Resources.ApplicationTitle

        ' In enduser mode PanelEx1 is hidden, the device is laid out on the right, the second pair
        ' of restart and end links is shown and the website link is set; otherwise the device sits
        ' on the left and that pair stays hidden.
        If Main.EnabledProgramType = Main.ProgramFunctionType.enduser Then
            PanelEx1.Visible = False
            LayoutMode = LayoutModes.DeviceRight
            linkEnd1.Visible = True
            linkRestart1.Visible = True

            Me.URL = My.Resources.string108_UrlHappySite
            Me.URLtext = My.Resources.string105_LinkHappyWebsite
        Else
            LayoutMode = LayoutModes.DeviceLeft
            PanelEx1.Visible = True
            linkEnd1.Visible = False
            linkRestart1.Visible = False
        End If
    End Sub

End Class
