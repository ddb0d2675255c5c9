' Handles printing for the library form: looking up a borrowed book for its return, printing a
' single-page loan slip, and printing the inventory lists. ReturnBookSearch checks that the typed
' ID is in the borrowed grid, then fills the return panel from three SQLite queries run through
' Biblio.BookFillDataset. PrintEmprunt and InventoryPrint follow the same setup: ask for a
' printer, copy its settings, force 40-unit margins, A4 when the printer offers it, and portrait,
' then open the shared previewdialog. DoPrint draws the loan slip from the borrow panel's
' controls. EndPrint and EndPrintInventory run after each preview render and each real print.
Imports System
Imports System.Data
Imports System.Data.SQLite
Imports System.IO.Path
Imports System.IO.Compression
Imports System.Windows.Forms
Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the return panel only for a book in ReturnTable, the grid of borrowed books. The
    ''' new-state controls and the confirm button stay as they are unless the lookup succeeds.
    ''' </summary>
    Private Sub ReturnBookSearch(sender As Object, e As EventArgs)
        Dim ReturnStatus As Boolean = False
        Dim ReturnBookBorrowed As DataGridViewRow

        If String.IsNullOrEmpty(ReturnBookIDValue.Text) Then
            MsgBox("Attention! Veuillez indiquer un identifiant!")
        Else
            ' Linear scan that stops at the first row whose ID cell text matches the typed text
            ' exactly, case included.
            For Each ReturnBookBorrowed In ReturnTable.Rows
                If ReturnBookBorrowed.Cells("ID").Value.ToString() = ReturnBookIDValue.Text Then
                    ReturnStatus = True
                    Exit For
                End If
            Next

            If ReturnStatus = False Then
                MsgBox("Attention! L'identifiant introduit n'a pas le status emprunté!")
            Else
                ' Doubles single quotes so the value cannot end the SQL string literal. For
                ' example, a typed A'1 becomes A''1, which SQLite reads back as A'1.
                Dim ReturnBookIDLiteral As String = ReturnBookIDValue.Text.Replace("'", "''")
                BookData = Biblio.BookFillDataset("SELECT Book.BookID AS BookID, Book.BookTitle AS BookTitle, Author.AuthorName AS AuthorName, Book.BookEditor AS BookEditor, Genre.GenreName AS GenreName, Book.BookLocation AS BookLocation, Book.BookCotation AS BookCotation, State.StateName AS StateName, Book.BookStateDetail AS BookStateDetail, Book.BookReference AS BookReference FROM Book LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID LEFT JOIN State ON Book.BookStateID = State.StateID WHERE Book.BookID = '" & ReturnBookIDLiteral & "';")
                ' The book ID is kept in the title box's Tag so later steps can use it without
                ' parsing the displayed text. Rows(0) needs the query to return a row, and an
                ' empty result throws here.
                ReturnBookTitleValue.Tag = BookData.Tables(0).Rows(0)("BookID").ToString
                ReturnBookTitleValue.Text = BookData.Tables(0).Rows(0)("BookTitle").ToString
                ReturnBookAuthorValue.Text = BookData.Tables(0).Rows(0)("AuthorName").ToString
                ReturnBookEditorValue.Text = BookData.Tables(0).Rows(0)("BookEditor").ToString
                ReturnBookGenreValue.Text = BookData.Tables(0).Rows(0)("GenreName").ToString
                ReturnBookLocValue.Text = BookData.Tables(0).Rows(0)("BookLocation").ToString
                ReturnBookDeweyValue.Text = BookData.Tables(0).Rows(0)("BookCotation").ToString
                ReturnBookStateValue.Text = BookData.Tables(0).Rows(0)("StateName").ToString
                ReturnBookStateDetailValue.Text = BookData.Tables(0).Rows(0)("BookStateDetail").ToString
                ' The editable new-detail box starts with the current detail, so the user changes
                ' the text instead of retyping it.
                ReturnBookNewStateDetailValue.Text = BookData.Tables(0).Rows(0)("BookStateDetail").ToString
                ReturnBookRefValue.Text = BookData.Tables(0).Rows(0)("BookReference").ToString
                ' The borrower comes from the Moves row with the highest MovesID for this book,
                ' taken as the most recent move. The SQLite || operator joins name and first name
                ' with a space.
                BookData = Biblio.BookFillDataset("SELECT Emprunteur.EmprunteurID AS EmprunteurID, Emprunteur.Name || ' ' || Emprunteur.FirstName AS Emprunteur FROM Moves LEFT JOIN Emprunteur ON Moves.EmprunteurID = Emprunteur.EmprunteurID WHERE Moves.BookID = '" & ReturnBookIDLiteral & "' ORDER BY Moves.MovesID DESC LIMIT 1;")
                ReturnBorrowerValue.Text = BookData.Tables(0).Rows(0)("Emprunteur").ToString
                ReturnBorrowerValue.Tag = BookData.Tables(0).Rows(0)("EmprunteurID").ToString
                ' Only states with StateID above 2 are offered as the state after return.
                BookData = Biblio.BookFillDataset("SELECT StateID, StateName FROM State WHERE StateID > 2;")
                ReturnBookNewStateValue.DataSource = BookData.Tables(0)
                ' Binding the table selects its first row, so the selection is cleared to leave
                ' the combo empty before the prompt text is shown.
                ReturnBookNewStateValue.SelectedIndex = -1
                ReturnBookNewStateValue.Text = "Choisir ou Ecrire Etat du Livre"
                ReturnBookNewStateValue.Enabled = True
                ReturnBookNewStateDetailValue.Enabled = True
                ReturnBookConfirm.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new PrintDocument on each call, so the two handlers are attached to a fresh
    ''' instance and never pile up across calls.
    ''' </summary>
    Private Sub PrintEmprunt(sender As Object, e As EventArgs)

        Dim pdcModel As New PrintDocument()
        Dim pdiaModel As New PrintDialog()

        AddHandler pdcModel.PrintPage, AddressOf DoPrint
        AddHandler pdcModel.EndPrint, AddressOf EndPrint

        ' An empty role box is treated as meaning no borrower has been chosen yet.
        If BorrowerRoleValue.Text = "" Then
            MsgBox("Veuillez d'abord choisir un emprunteur")
        Else

            If pdiaModel.ShowDialog(Me) = DialogResult.OK Then
                ' Copying the dialog's printer name and default page settings is what sends the
                ' preview and the print job to the printer the user picked.
                pdcModel.PrinterSettings.PrinterName = pdiaModel.PrinterSettings.PrinterName
                pdcModel.DefaultPageSettings = pdiaModel.PrinterSettings.DefaultPageSettings
                ' Margins are in hundredths of an inch, so 40 is 0.4 inch on each side. DoPrint
                ' derives all its layout from these margins.
                pdcModel.DefaultPageSettings.Margins = New Margins(40, 40, 40, 40)

                ' Takes the first paper size whose Kind is A4. If the printer lists none, the
                ' copied default size stays.
                For modSel As Integer = 0 To pdiaModel.PrinterSettings.PaperSizes.Count - 1

                    If pdiaModel.PrinterSettings.PaperSizes.Item(modSel).Kind = PaperKind.A4 Then
                        pdcModel.DefaultPageSettings.PaperSize = pdiaModel.PrinterSettings.PaperSizes.Item(modSel)
                        Exit For

                    End If

                Next

                pdcModel.DefaultPageSettings.Landscape = False

                previewdialog.Document = pdcModel
                ' Assumes the preview dialog's second control is its toolbar. TryCast yields
                ' Nothing otherwise, and the close button is then left alone.
                Dim previewtoolstrip As ToolStrip = TryCast(previewdialog.Controls(1), ToolStrip)
                ' For the loan slip, the close button and the window control box are shown so the
                ' user can leave the preview without printing. InventoryPrint hides both.
                If previewtoolstrip IsNot Nothing Then previewtoolstrip.Items("closeToolStripButton").Visible = True
                previewdialog.ControlBox = True

                previewdialog.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the whole slip on one page, since HasMorePages is never set. For A4 (827 by 1169) with
    ''' 40 margins, the working area is 747 by 1089.
    ''' </summary>
    Private Sub DoPrint(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)

        ' The fonts are created for each page event and disposed at the end of it.
        Dim fntBorrow As New Font("Times New Roman", 16, FontStyle.Bold)
        Dim fntBorrowItalics As New Font("Times New Roman", 16, FontStyle.Italic)
        Dim fntBorrowTitle As New Font("Comic Sans MS", 24, FontStyle.Regular)
        Dim fntBorrowLabel As New Font("Times New Roman", 10, FontStyle.Regular)

        Dim pdcModel As PrintDocument = CType(sender, Drawing.Printing.PrintDocument)


        Dim layMargins As Drawing.Printing.Margins = pdcModel.DefaultPageSettings.Margins

        'define left and right margins as left and right padding
        Dim lngMarginLeft As Single = layMargins.Left
        Dim lngMarginRight As Single = layMargins.Right

        'define top and bottom margins as top and bottom padding
        Dim lngMarginTop As Single = layMargins.Top
        Dim lngMarginBottom As Single = layMargins.Bottom

        'clear up pagesettings
        layMargins = Nothing

        Dim layPaperSize As Drawing.Printing.PaperSize = pdcModel.DefaultPageSettings.PaperSize

        'define actual working width and height
        Dim lngRealWidth As Single = layPaperSize.Width - lngMarginLeft - lngMarginRight
        Dim lngRealHeight As Single = layPaperSize.Height - lngMarginTop - lngMarginBottom

        'define original width and height
        Dim lngWidth As Single = layPaperSize.Width
        Dim lngHeight As Single = layPaperSize.Height

        'clear up pagesettings
        layPaperSize = Nothing


        ' Book box: left 40, top 40+120=160, width 747, height 1089/3=363.
        Dim rectEmpruntInfo As New Rectangle(
            Convert.ToInt32(lngMarginLeft),
            Convert.ToInt32(lngMarginTop) + 120,
            Convert.ToInt32(lngRealWidth),
            Convert.ToInt32(lngRealHeight / 3))
        ' Borrower box: top 160+363+100=623, and height 1089/6=181.5, which Convert.ToInt32 rounds
        ' to even, giving 182.
        Dim rectEmprunteurInfo As New Rectangle(
            Convert.ToInt32(lngMarginLeft),
            rectEmpruntInfo.Bottom + 100,
            Convert.ToInt32(lngRealWidth),
            Convert.ToInt32(lngRealHeight / 6))
        ' Wrapping area for the state detail value. x is CInt(40+186.75)=227, top is 160+195=355
        ' on the last text row, and the size is 560 by 120. The text wraps inside it.
        Dim rectEmpruntTitle As New Rectangle(
            CInt(Convert.ToInt32(lngMarginLeft) + (rectEmpruntInfo.Width / 4)),
            rectEmpruntInfo.Top + 195,
            CInt(rectEmpruntInfo.Width / 4 * 3),
            120
            )
        ' Two signature boxes share the width less a 100 gap. (747-100)/2=323.5, which rounds to
        ' even to give 324, and each box is 91 high (1089/12=90.75). They start at 623+182+50=855.
        Dim rectSignatureAnim As New Rectangle(
            Convert.ToInt32(lngMarginLeft),
            rectEmprunteurInfo.Bottom + 50,
            CInt((Convert.ToInt32(lngRealWidth) - 100) / 2),
            Convert.ToInt32(lngRealHeight / 12))
        ' The right box starts at CInt(40+323.5+100)=464, leaving exactly 100 between 364 and 464.
        Dim rectSignatureEmp As New Rectangle(
            CInt(Convert.ToInt32(lngMarginLeft) + ((Convert.ToInt32(lngRealWidth) - 100) / 2) + 100),
            rectEmprunteurInfo.Bottom + 50,
            CInt((Convert.ToInt32(lngRealWidth) - 100) / 2),
            Convert.ToInt32(lngRealHeight / 12))

        Dim strToday As String = Today.ToLongDateString
        Dim Today_Width As Single = e.Graphics.MeasureString(strToday, fntBorrow).Width
        ' lngCurrentY holds only the height of the current string, not a running position.
        ' Subtracting it from a box's top puts the text just above that box.
        Dim lngCurrentY As Single = e.Graphics.MeasureString(strToday, fntBorrow).Height
        ' Right-aligned, so the date ends at the right margin.
        e.Graphics.DrawString(strToday, fntBorrow, Brushes.Black, lngMarginLeft + lngRealWidth - Today_Width, rectEmpruntInfo.Top - lngCurrentY)
        Dim strBookID As String = "Identifiant Livre : " & BorrowedBookTitleValue.Tag
        lngCurrentY = e.Graphics.MeasureString(strBookID, fntBorrow).Height
        e.Graphics.DrawString(strBookID, fntBorrow, Brushes.Black, lngMarginLeft, rectEmpruntInfo.Top - lngCurrentY)
        Dim strBorrowerrID As String
        ' While the name combo still shows its prompt, the borrower was chosen through the
        ' pseudonym combo, so that combo's SelectedValue supplies the ID. The same test picks the
        ' displayed name further down.
        If BorrowerValue.Text = "Choisir ou Trouver un Emprunteur" Then
            strBorrowerrID = "Identifiant Emprunteur : " & BorrowerPseudoValue.SelectedValue.ToString
        Else
            strBorrowerrID = "Identifiant Emprunteur : " & BorrowerValue.SelectedValue.ToString
        End If
        lngCurrentY = e.Graphics.MeasureString(strBorrowerrID, fntBorrow).Height
        e.Graphics.DrawString(strBorrowerrID, fntBorrow, Brushes.Black, lngMarginLeft, rectEmprunteurInfo.Top - lngCurrentY)

        Dim Signature_Width As Single = e.Graphics.MeasureString("Emprunt de Livre", fntBorrowTitle).Width

        ' Centres the title across the working width at the top margin.
        e.Graphics.DrawString("Emprunt de Livre", fntBorrowTitle, Brushes.Black, lngMarginLeft + (lngRealWidth - Signature_Width) / 2, lngMarginTop)

        Signature_Width = e.Graphics.MeasureString("Signature Animateur", fntBorrowLabel).Width
        ' The label is centred horizontally within its signature box and sits at the box's top
        ' edge.
        e.Graphics.DrawString("Signature Animateur", fntBorrowLabel, Brushes.Black, rectSignatureAnim.Left + (rectSignatureAnim.Width - Signature_Width) / 2, rectSignatureAnim.Top)

        Signature_Width = e.Graphics.MeasureString("Signature Emprunteur", fntBorrowLabel).Width
        e.Graphics.DrawString("Signature Emprunteur", fntBorrowLabel, Brushes.Black, rectSignatureEmp.Left + (rectSignatureEmp.Width - Signature_Width) / 2, rectSignatureEmp.Top)


        e.Graphics.DrawRectangle(Pens.Black, rectEmpruntInfo)
        Dim BorrowedBookTitleWidth As Single = e.Graphics.MeasureString(BorrowedBookTitleLabel.Text, fntBorrow).Width
        ' Each row puts a right-aligned label ending at the quarter line of the box and its italic
        ' value starting there. Rows step by 35 from +20 to +195.
        e.Graphics.DrawString(BorrowedBookTitleLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4) - BorrowedBookTitleWidth), rectEmpruntInfo.Top + 20)
        e.Graphics.DrawString(BorrowedBookTitleValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4)), rectEmpruntInfo.Top + 20)

        Dim BorrowedBookAuthorWidth As Single = e.Graphics.MeasureString(BorrowedBookAuthorLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowedBookAuthorLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4) - BorrowedBookAuthorWidth), rectEmpruntInfo.Top + 55)
        e.Graphics.DrawString(BorrowedBookAuthorValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4)), rectEmpruntInfo.Top + 55)

        Dim BorrowedBookEditorWidth As Single = e.Graphics.MeasureString(BorrowedBookEditorLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowedBookEditorLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4) - BorrowedBookEditorWidth), rectEmpruntInfo.Top + 90)
        e.Graphics.DrawString(BorrowedBookEditorValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4)), rectEmpruntInfo.Top + 90)

        Dim BorrowedBookGenreWidth As Single = e.Graphics.MeasureString(BorrowedBookGenreLabel.Text, fntBorrow).Width
        ' Second column: the label ends at the three-quarter line and the value starts there, on
        ' the same row as the editor.
        e.Graphics.DrawString(BorrowedBookGenreLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4 * 3) - BorrowedBookGenreWidth), rectEmpruntInfo.Top + 90)
        e.Graphics.DrawString(BorrowedBookGenreValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4 * 3)), rectEmpruntInfo.Top + 90)

        Dim BorrowedBookLocWidth As Single = e.Graphics.MeasureString(BorrowedBookLocLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowedBookLocLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4) - BorrowedBookLocWidth), rectEmpruntInfo.Top + 125)
        e.Graphics.DrawString(BorrowedBookLocValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4)), rectEmpruntInfo.Top + 125)

        Dim BorrowedBookDeweyWidth As Single = e.Graphics.MeasureString(BorrowedBookDeweyLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowedBookDeweyLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4 * 3) - BorrowedBookDeweyWidth), rectEmpruntInfo.Top + 125)
        e.Graphics.DrawString(BorrowedBookDeweyValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4 * 3)), rectEmpruntInfo.Top + 125)

        Dim BorrowedBookStateWidth As Single = e.Graphics.MeasureString(BorrowedBookStateLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowedBookStateLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4) - BorrowedBookStateWidth), rectEmpruntInfo.Top + 160)
        e.Graphics.DrawString(BorrowedBookStateValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4)), rectEmpruntInfo.Top + 160)

        Dim BorrowedBookStateDetailWidth As Single = e.Graphics.MeasureString(BorrowedBookStateDetailLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowedBookStateDetailLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4) - BorrowedBookStateDetailWidth), rectEmpruntInfo.Top + 195)
        ' Drawing into the rectangle instead of at a point lets long state details wrap within 560
        ' by 120.
        e.Graphics.DrawString(BorrowedBookStateDetailValue.Text, fntBorrowItalics, Brushes.Black, rectEmpruntTitle)

        Dim BorrowedBookRefWidth As Single = e.Graphics.MeasureString(BorrowedBookRefLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowedBookRefLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4 * 3) - BorrowedBookRefWidth), rectEmpruntInfo.Top + 160)
        e.Graphics.DrawString(BorrowedBookRefValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmpruntInfo.Left + (rectEmpruntInfo.Width / 4 * 3)), rectEmpruntInfo.Top + 160)

        e.Graphics.DrawRectangle(Pens.Black, rectEmprunteurInfo)
        Dim BorrowerLabelWidth As Single = e.Graphics.MeasureString(BorrowerLabel.Text, fntBorrow).Width
        ' The borrower box uses the same quarter-line alignment, with rows at +20, +55 and +90.
        e.Graphics.DrawString(BorrowerLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmprunteurInfo.Left + (rectEmprunteurInfo.Width / 4) - BorrowerLabelWidth), rectEmprunteurInfo.Top + 20)
        If BorrowerValue.Text = "Choisir ou Trouver un Emprunteur" Then
            e.Graphics.DrawString(BorrowerPseudoValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmprunteurInfo.Left + (rectEmprunteurInfo.Width / 4)), rectEmprunteurInfo.Top + 20)
        Else
            e.Graphics.DrawString(BorrowerValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmprunteurInfo.Left + (rectEmprunteurInfo.Width / 4)), rectEmprunteurInfo.Top + 20)
        End If

        Dim BorrowerRoleLabelWidth As Single = e.Graphics.MeasureString(BorrowerRoleLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowerRoleLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmprunteurInfo.Left + (rectEmprunteurInfo.Width / 4) - BorrowerRoleLabelWidth), rectEmprunteurInfo.Top + 55)
        e.Graphics.DrawString(BorrowerRoleValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmprunteurInfo.Left + (rectEmprunteurInfo.Width / 4)), rectEmprunteurInfo.Top + 55)

        Dim BorrowerClassLabelWidth As Single = e.Graphics.MeasureString(BorrowerClassLabel.Text, fntBorrow).Width
        e.Graphics.DrawString(BorrowerClassLabel.Text, fntBorrow, Brushes.Black, CSng(rectEmprunteurInfo.Left + (rectEmprunteurInfo.Width / 4) - BorrowerClassLabelWidth), rectEmprunteurInfo.Top + 90)
        e.Graphics.DrawString(BorrowerClassValue.Text, fntBorrowItalics, Brushes.Black, CSng(rectEmprunteurInfo.Left + (rectEmprunteurInfo.Width / 4)), rectEmprunteurInfo.Top + 90)

        e.Graphics.DrawRectangle(Pens.Black, rectSignatureAnim)
        e.Graphics.DrawRectangle(Pens.Black, rectSignatureEmp)

        fntBorrow.Dispose()
        fntBorrowItalics.Dispose()
        fntBorrowTitle.Dispose()
        fntBorrowLabel.Dispose()
    End Sub

    ''' <summary>
    ''' Fires both after the preview renders pages and after a real print. IsPreview tells the two
    ''' apart.
    ''' </summary>
    Private Sub EndPrint(ByVal sender As Object, ByVal e As Drawing.Printing.PrintEventArgs)

        Dim Document As PrintDocument = CType(sender, Drawing.Printing.PrintDocument)

        ' Only a real print marks the loan as printed and closes the preview. Rendering the
        ' preview changes neither.
        If Document.PrintController.IsPreview() = False Then
            BorrowPrinted = True
            previewdialog.Close()
        End If
    End Sub

    ''' <summary>
    ''' Both counters are reset to 0 before the dialog opens and before any page event of this
    ''' document can fire.
    ''' </summary>
    Private Sub InventoryPrint()

        Dim DialogRes As DialogResult
        PrintInventoryStatus = 0
        PrintInventoryLimit = 0

        Dim pdcModel As New PrintDocument()
        Dim pdiaModel As New PrintDialog()

        ' Handlers are attached to a new PrintDocument, so each run has its own pair.
        AddHandler pdcModel.PrintPage, AddressOf DoPrintInventory
        AddHandler pdcModel.EndPrint, AddressOf EndPrintInventory

        DialogRes = pdiaModel.ShowDialog(Me)

        If DialogRes = DialogResult.OK Then
            pdcModel.PrinterSettings.PrinterName = pdiaModel.PrinterSettings.PrinterName
            pdcModel.DefaultPageSettings = pdiaModel.PrinterSettings.DefaultPageSettings
            ' Same page setup as the loan slip: 40 margins, the first A4 size the printer lists,
            ' and portrait.
            pdcModel.DefaultPageSettings.Margins = New Margins(40, 40, 40, 40)

            For modSel As Integer = 0 To pdiaModel.PrinterSettings.PaperSizes.Count - 1

                If pdiaModel.PrinterSettings.PaperSizes.Item(modSel).Kind = PaperKind.A4 Then
                    pdcModel.DefaultPageSettings.PaperSize = pdiaModel.PrinterSettings.PaperSizes.Item(modSel)
                    Exit For

                End If

            Next

            pdcModel.DefaultPageSettings.Landscape = False

            previewdialog.Document = pdcModel
            Dim previewtoolstrip As ToolStrip = TryCast(previewdialog.Controls(1), ToolStrip)
            ' The close button and the control box are hidden, so the preview cannot be closed
            ' from its toolbar or title bar.
            If previewtoolstrip IsNot Nothing Then previewtoolstrip.Items("closeToolStripButton").Visible = False
            previewdialog.ControlBox = False

            previewdialog.ShowDialog(Me)
        ElseIf DialogRes = DialogResult.Cancel Then

            MsgBox("Vous avez annulé l'impression des listes d'inventaire !" + vbNewLine + "Vous pouvez finaliser l'inventaire sans correction pour recommencer.")
            InventoryProgress.Visible = False
            ' The progress window is hidden, disposed and set to Nothing, so later code has to
            ' handle a missing InventoryProgress.
            InventoryProgress.Dispose()
            InventoryProgress = Nothing

            ' Looks the nested controls up by name. If either name is absent, the lookup returns
            ' Nothing and setting Text throws.
            PaneauInventaire.Controls("ProgressBarPanel").Controls("ProgressBarlbl").Text = "INVENTAIRE EN COURS"
        End If


    End Sub

End Class
