' Prints an inventory report for a list of book statuses, one status after another, and builds the
' restock panel whose grid lists books to check back in. DoPrintInventory is the PrintPage
' handler: it draws one page, then uses e.HasMorePages together with the form-level counters
' PrintInventoryStatus, PrintInventoryLimit, PrintInventoryPage and PrintInventoryTotalPage to
' move to the next page, or to the next status that has books. EndPrintInventory clears the
' progress bar only after a real print. Because the counters persist between calls, they must be
' reset at the end of a run so that a print after a preview starts again from the first status.
Imports System.Drawing.Printing
Imports System.Data.SQLite
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page for the status at InventorySelectedStatus(PrintInventoryStatus). It lays out
    ''' a centred title, a header row and vertical column rules, then up to entrylimit books, each
    ''' taking four text lines, and decides whether another page follows. The printing engine calls
    ''' it again while e.HasMorePages is True, and the state carried between those calls lives only
    ''' in the PrintInventory* fields.
    ''' </summary>
    Private Sub DoPrintInventory(sender As Object, e As PrintPageEventArgs)

        Dim debutx As Single
        Dim finx As Single
        Dim debuty As Single

        Dim finy As Single
        Dim usefullwidth As Single
        Dim usefullheight As Single
        Dim pagewidth As Single
        Dim pageheight As Single

        Dim currentx As Single
        Dim size As Single
        Dim lineheight As Single
        Dim cotationheight As Single

        Dim row As Integer

        Dim xplus As List(Of Single) = New List(Of Single)

        Dim Detail As String

        Dim lignefont As Font
        Dim cotationfont As Font
        Dim fieldfont As Font
        Dim detailfont As Font
        Dim titlefont As Font

        lignefont = New Font("Times New Roman", 14, FontStyle.Bold)
        cotationfont = New Font("Times New Roman", 12, FontStyle.Italic)
        fieldfont = New Font("Times New Roman", 10, FontStyle.Underline)
        detailfont = New Font("Times New Roman", 10, FontStyle.Italic)
        titlefont = New Font("Comic Sans MS", 24, FontStyle.Regular)

        Dim pd As PrintDocument

        pd = sender

        ' Margins and PaperSize are both in hundredths of an inch, so the usable area below is
        ' paper minus margins. For example, 850 wide with 100 on each side leaves 650.
        With pd.DefaultPageSettings.Margins

            debutx = .Left
            finx = .Right
            debuty = .Top
            finy = .Bottom

        End With

        ' The page is sized from the document's default page settings, not from e.PageSettings, so
        ' every page shares one layout.
        With pd.DefaultPageSettings.PaperSize

            usefullwidth = .Width - debutx - finx
            usefullheight = .Height - debuty - finy
            pagewidth = .Width
            pageheight = .Height

        End With


        xplus.Clear()

        ' Only the display name of the current status is fetched here, for the title. BookData is
        ' then reused for the detail rows further down.
        BookData = Biblio.BookFillDataset("SELECT StatusName FROM Status WHERE StatusID = " & InventorySelectedStatus(PrintInventoryStatus))

        ' Centring: x = left margin + (usable width - title width) / 2. With 650 usable and a
        ' 250-wide title, the title starts 200 past the left margin. The title height becomes the
        ' vertical offset for everything below it.
        size = e.Graphics.MeasureString("INVENTAIRE " & BookData.Tables(0).Rows(0).Item("StatusName") & " PAGE " & PrintInventoryPage, titlefont).Width
        cotationheight = e.Graphics.MeasureString("INVENTAIRE " & BookData.Tables(0).Rows(0).Item("StatusName") & " PAGE " & PrintInventoryPage, titlefont).Height
        e.Graphics.DrawString("INVENTAIRE " & BookData.Tables(0).Rows(0).Item("StatusName") & " PAGE " & PrintInventoryPage, titlefont, Brushes.Black, debutx + (usefullwidth - size) / 2, debuty)

        lineheight = e.Graphics.MeasureString("N° de ligne", lignefont).Height
        size = e.Graphics.MeasureString("N° de ligne", lignefont).Width
        e.Graphics.DrawString("N° de ligne", lignefont, Brushes.Black, debutx, debuty + cotationheight + 10)
        ' Books per page: space below the title and header, divided by the line pitch (font height
        ' plus a quarter), divided by the four lines each book takes. Example: 900 usable, title
        ' 40, header 22, font height 16 gives (900 - 40 - 22 - 20) / 20 / 4 = 10.2, so 10 books.
        ' Math.Floor keeps only the books that fit.
        Dim entrylimit As Integer = Math.Floor((usefullheight - cotationheight - lineheight - 20) / (detailfont.Height + detailfont.Height / 4) / 4)

        ' xplus holds x positions from left to right. Entry 0 is the right edge of the line-number
        ' column, and the header cases add one or two more column edges after it.
        xplus.Add(debutx + size)
        e.Graphics.DrawLine(Pens.Black, xplus(0), debuty + cotationheight + 10, xplus(0), debuty + usefullheight)

        ' Horizontal rule under the header row, drawn 10 units below the title like the header
        ' text.
        e.Graphics.DrawLine(Pens.Black, debutx, debuty + cotationheight + lineheight + 10, debutx + usefullwidth, debuty + cotationheight + lineheight + 10)

        ' GestionLoc_User chooses which reference columns appear: location only, Dewey cotation
        ' only, or both. Any other value adds no column, so "Detail Livre" then starts at
        ' xplus(0).
        Select Case UserSettings.GestionLoc_User
            Case "Emplacement"

                size = e.Graphics.MeasureString("Emplacement", lignefont).Width
                e.Graphics.DrawString("Emplacement", lignefont, Brushes.Black, xplus(0), debuty + cotationheight + 10)

                xplus.Add(xplus(0) + size)
                e.Graphics.DrawLine(Pens.Black, xplus(1), debuty + cotationheight + 10, xplus(1), debuty + usefullheight)

            Case "Cotation DEWEY"

                size = e.Graphics.MeasureString("Cotation", lignefont).Width
                e.Graphics.DrawString("Cotation", lignefont, Brushes.Black, xplus(0), debuty + cotationheight + 10)

                xplus.Add(xplus(0) + size)
                e.Graphics.DrawLine(Pens.Black, xplus(1), debuty + cotationheight + 10, xplus(1), debuty + usefullheight)

            Case "Les Deux"

                size = e.Graphics.MeasureString("Cotation", lignefont).Width
                e.Graphics.DrawString("Cotation", lignefont, Brushes.Black, xplus(0), debuty + cotationheight + 10)

                xplus.Add(xplus(0) + size)
                e.Graphics.DrawLine(Pens.Black, xplus(1), debuty + cotationheight + 10, xplus(1), debuty + usefullheight)

                size = e.Graphics.MeasureString("Emplacement", lignefont).Width
                e.Graphics.DrawString("Emplacement", lignefont, Brushes.Black, xplus(1), debuty + cotationheight + 10)

                xplus.Add(xplus(1) + size)
                e.Graphics.DrawLine(Pens.Black, xplus(2), debuty + cotationheight + 10, xplus(2), debuty + usefullheight)

        End Select

        ' The detail heading always sits at the last column edge, however many columns the case
        ' above added.
        e.Graphics.DrawString("Detail Livre", lignefont, Brushes.Black, xplus(xplus.Count - 1), debuty + cotationheight + 10)

        ' Each inventory line is matched to the most recent move of its book (the subquery takes
        ' the highest MovesID). The WHERE clause then keeps books whose latest move has the
        ' current status.
        Detail = "SELECT Inventory.InventoryID AS Ligne, Book.BookCotation AS Cotation, Book.BookLocation AS Emplacement, Book.BookTitle AS Titre, Author.AuthorName AS Auteur, Book.BookEditor AS Editeur, Genre.GenreName AS GenreLivre, Fond.FondName AS FondName, State.StateName AS Etat FROM Inventory LEFT JOIN Book ON Inventory.BookID = Book.BookID INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) LEFT JOIN Status ON Moves.StatusID = Status.StatusID LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID LEFT JOIN State ON Book.BookStateID = State.StateID LEFT JOIN Fond ON Book.BookFondID = Fond.FondID WHERE Moves.StatusID = " & InventorySelectedStatus(PrintInventoryStatus)
        ' PrintInventoryLimit counts the pages already printed for this status. Both the row cap
        ' and the offset are entrylimit times that count: with entrylimit 10 and a count of 2, the
        ' query gets LIMIT 20 OFFSET 20. The first page simply takes LIMIT entrylimit.
        If PrintInventoryLimit > 0 Then
            Detail += " LIMIT " & entrylimit * PrintInventoryLimit & " OFFSET " & entrylimit * PrintInventoryLimit
        Else
            Detail += " LIMIT " & entrylimit
        End If

        BookData = Biblio.BookFillDataset(Detail)

        row = 0

        ' row counts text lines, not books, so the y of any line is the start of the body plus row
        ' times the line pitch (font height plus a quarter).
        For Each dr As DataRow In BookData.Tables(0).Rows

            ' The inventory line number goes in the first column. The reference values use
            ' cotationfont, which is larger than the detail text.
            e.Graphics.DrawString(dr.Item("Ligne"), cotationfont, Brushes.Black, debutx, debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

            Select Case UserSettings.GestionLoc_User
                Case "Emplacement"

                    e.Graphics.DrawString(dr.Item("Emplacement"), cotationfont, Brushes.Black, xplus(0), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    ' Each label is measured so that its value starts right after it. Each book
                    ' appends new xplus entries, but the fixed indexes read the ones added for the
                    ' first book. Those equal the later ones, because the label texts and fonts
                    ' never change.
                    size = e.Graphics.MeasureString("Titre : ", fieldfont).Width
                    e.Graphics.DrawString("Titre : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("Titre").ToString, detailfont, Brushes.Black, xplus(2), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Auteur : ", fieldfont).Width
                    e.Graphics.DrawString("Auteur : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("Auteur").ToString, detailfont, Brushes.Black, xplus(3), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Editeur : ", fieldfont).Width
                    e.Graphics.DrawString("Editeur : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("Editeur").ToString, detailfont, Brushes.Black, xplus(4), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    ' Genre and Etat start halfway between the detail column and the paper's right
                    ' edge. With xplus(1) at 200 and a page 850 wide, that is 200 + 325 = 525.
                    xplus.Add(xplus(1) + (pagewidth - xplus(1)) / 2)
                    size = e.Graphics.MeasureString("Genre : ", fieldfont).Width
                    e.Graphics.DrawString("Genre : ", fieldfont, Brushes.Black, xplus(5), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(5) + size)
                    e.Graphics.DrawString(dr.Item("GenreLivre").ToString, detailfont, Brushes.Black, xplus(6), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    ' The fourth line pairs Fond on the left with Etat du Livre at the same
                    ' mid-page position used for Genre.
                    size = e.Graphics.MeasureString("Fond : ", fieldfont).Width
                    e.Graphics.DrawString("Fond : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("FondName").ToString, detailfont, Brushes.Black, xplus(7), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    size = e.Graphics.MeasureString("Etat du Livre : ", fieldfont).Width
                    e.Graphics.DrawString("Etat du Livre : ", fieldfont, Brushes.Black, xplus(5), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(5) + size)
                    e.Graphics.DrawString(dr.Item("Etat").ToString, detailfont, Brushes.Black, xplus(8), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))


                ' Same layout as the location case, except that the reference column shows the
                ' Dewey cotation.
                Case "Cotation DEWEY"

                    e.Graphics.DrawString(dr.Item("Cotation"), cotationfont, Brushes.Black, xplus(0), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    size = e.Graphics.MeasureString("Titre : ", fieldfont).Width
                    e.Graphics.DrawString("Titre : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("Titre").ToString, detailfont, Brushes.Black, xplus(2), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Auteur : ", fieldfont).Width
                    e.Graphics.DrawString("Auteur : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("Auteur").ToString, detailfont, Brushes.Black, xplus(3), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Editeur : ", fieldfont).Width
                    e.Graphics.DrawString("Editeur : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("Editeur").ToString, detailfont, Brushes.Black, xplus(4), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    xplus.Add(xplus(1) + (pagewidth - xplus(1)) / 2)
                    size = e.Graphics.MeasureString("Genre : ", fieldfont).Width
                    e.Graphics.DrawString("Genre : ", fieldfont, Brushes.Black, xplus(5), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(5) + size)
                    e.Graphics.DrawString(dr.Item("GenreLivre").ToString, detailfont, Brushes.Black, xplus(6), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Fond : ", fieldfont).Width
                    e.Graphics.DrawString("Fond : ", fieldfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(1) + size)
                    e.Graphics.DrawString(dr.Item("FondName").ToString, detailfont, Brushes.Black, xplus(7), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    size = e.Graphics.MeasureString("Etat du Livre : ", fieldfont).Width
                    e.Graphics.DrawString("Etat du Livre : ", fieldfont, Brushes.Black, xplus(5), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(5) + size)
                    e.Graphics.DrawString(dr.Item("Etat").ToString, detailfont, Brushes.Black, xplus(8), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))


                ' With both reference columns, the detail labels start one edge further right at
                ' xplus(2), so every following xplus index is one higher than in the other cases.
                Case "Les Deux"

                    e.Graphics.DrawString(dr.Item("Cotation"), cotationfont, Brushes.Black, xplus(0), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    e.Graphics.DrawString(dr.Item("Emplacement"), cotationfont, Brushes.Black, xplus(1), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    size = e.Graphics.MeasureString("Titre : ", fieldfont).Width
                    e.Graphics.DrawString("Titre : ", fieldfont, Brushes.Black, xplus(2), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(2) + size)
                    e.Graphics.DrawString(dr.Item("Titre").ToString, detailfont, Brushes.Black, xplus(3), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Auteur : ", fieldfont).Width
                    e.Graphics.DrawString("Auteur : ", fieldfont, Brushes.Black, xplus(2), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(2) + size)
                    e.Graphics.DrawString(dr.Item("Auteur").ToString, detailfont, Brushes.Black, xplus(4), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Editeur : ", fieldfont).Width
                    e.Graphics.DrawString("Editeur : ", fieldfont, Brushes.Black, xplus(2), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(2) + size)
                    e.Graphics.DrawString(dr.Item("Editeur").ToString, detailfont, Brushes.Black, xplus(5), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    ' The mid-page split is measured from xplus(2) here, since the detail area
                    ' starts there.
                    xplus.Add(xplus(2) + (pagewidth - xplus(2)) / 2)
                    size = e.Graphics.MeasureString("Genre : ", fieldfont).Width
                    e.Graphics.DrawString("Genre : ", fieldfont, Brushes.Black, xplus(6), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(6) + size)
                    e.Graphics.DrawString(dr.Item("GenreLivre").ToString, detailfont, Brushes.Black, xplus(7), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    row += 1
                    size = e.Graphics.MeasureString("Fond : ", fieldfont).Width
                    e.Graphics.DrawString("Fond : ", fieldfont, Brushes.Black, xplus(2), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(2) + size)
                    e.Graphics.DrawString(dr.Item("FondName").ToString, detailfont, Brushes.Black, xplus(8), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

                    size = e.Graphics.MeasureString("Etat du Livre : ", fieldfont).Width
                    e.Graphics.DrawString("Etat du Livre : ", fieldfont, Brushes.Black, xplus(6), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))
                    xplus.Add(xplus(6) + size)
                    e.Graphics.DrawString(dr.Item("Etat").ToString, detailfont, Brushes.Black, xplus(9), debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4)))

            End Select

            ' Fourth line increment. It also leaves row at the start of the next book, where the
            ' separator is drawn.
            row = row + 1

            ' Despite its name, currentx holds a y coordinate: the top of the next book's first
            ' line, where a gray rule separates the books.
            currentx = debuty + cotationheight + lineheight + 20 + (row * (detailfont.Height + detailfont.Height / 4))
            e.Graphics.DrawLine(Pens.Gray, debutx, currentx, debutx + usefullwidth, currentx)

            ' row counts text lines and each book uses exactly four (three increments inside the
            ' case plus one after it), so row / 4 is the number of books drawn on this page. A
            ' full page asks for another only when this status has a book left for it.
            If row / 4 >= entrylimit AndAlso Biblio.BookFillDataset(Detail.Substring(0, Detail.LastIndexOf(" LIMIT ")) & " LIMIT 1 OFFSET " & entrylimit * (PrintInventoryLimit + 1)).Tables(0).Rows.Count > 0 Then

                ' The probe found a row past this page, so the next call fetches the next slice of
                ' the same status under an advanced page number. Exit For stops drawing even if
                ' the query returned more rows.
                e.HasMorePages = True
                PrintInventoryLimit += 1
                PrintInventoryPage += 1
                PrintInventoryTotalPage += 1
                Exit For

            End If

        Next

        ' The current status is finished, so the loop searches for the next status that has at
        ' least one book. Statuses with no rows are skipped without printing a page.
        If e.HasMorePages = False Then

            Do

                ' The last selected status is done. The run ends here and every counter goes back
                ' to its starting value, so the next preview or print begins at status 0, page 1.
                If InventorySelectedStatus.Count = PrintInventoryStatus + 1 Then

                    ' In a preview pass the total page count becomes the bar's Maximum. During a
                    ' real print only Value advances, and DoEvents lets the bar repaint while the
                    ' print loop holds the UI thread.
                    If pd.PrintController.IsPreview Then

                        InventoryProgress.Maximum = PrintInventoryTotalPage

                    Else

                        InventoryProgress.Value = PrintInventoryTotalPage
                        Application.DoEvents()

                    End If

                    e.HasMorePages = False
                    PrintInventoryTotalPage = 1
                    PrintInventoryPage = 1
                    PrintInventoryStatus = 0
                    PrintInventoryLimit = 0
                    Exit Do

                Else

                    ' The progress bar moves on to the page count reached so far whenever a status
                    ' ends during a real print.
                    If Not pd.PrintController.IsPreview Then

                        InventoryProgress.Value = PrintInventoryTotalPage
                        Application.DoEvents()

                    End If

                    PrintInventoryStatus += 1
                    ' Only the row count matters here: a non-empty result starts a new page for
                    ' this status, with its page number and slice reset to the start.
                    BookData = Biblio.BookFillDataset("SELECT Inventory.InventoryID AS Ligne FROM Inventory LEFT JOIN Book ON Inventory.BookID = Book.BookID INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) LEFT JOIN Status ON Moves.StatusID = Status.StatusID WHERE Moves.StatusID = " & InventorySelectedStatus(PrintInventoryStatus))
                    ' An empty result leaves HasMorePages False, and the Loop Until condition
                    ' repeats the search with the next status.
                    If BookData.Tables(0).Rows.Count > 0 Then
                        PrintInventoryTotalPage += 1
                        PrintInventoryPage = 1
                        PrintInventoryLimit = 0
                        e.HasMorePages = True

                    End If

                End If

            Loop Until BookData.Tables(0).Rows.Count > 0

        End If

        ' These fonts are created on every page call, so they are released before returning.
        lignefont.Dispose()
        cotationfont.Dispose()
        fieldfont.Dispose()
        detailfont.Dispose()
        titlefont.Dispose()

    End Sub
    ''' <summary>
    ''' EndPrint handler. After a preview nothing is torn down, so a print started from the preview
    ''' can still use the progress bar.
    ''' </summary>
    Private Sub EndPrintInventory(sender As Object, e As PrintEventArgs)

        Dim pd As PrintDocument

        pd = sender

        ' After a real print the progress bar is removed and disposed. The field is set to Nothing
        ' so that it no longer refers to the disposed control. The panel label goes back to its
        ' idle text and the preview dialog closes.
        If pd.PrintController.IsPreview = False Then

            InventoryProgress.Visible = False
            InventoryProgress.Dispose()
            InventoryProgress = Nothing
            PaneauInventaire.Controls("ProgressBarPanel").Controls("ProgressBarlbl").Text = "INVENTAIRE EN COURS"
            previewdialog.Close()

        End If

    End Sub


    ''' <summary>
    ''' Builds the restock view on PaneauInventaire: an instruction label, a grid of books, a
    ''' confirm button wired to RemiseStockConfirm, and the shared back button. The grid lists books
    ''' whose most recent move has StatusID 5, with a checkbox column for marking the ones returned
    ''' to stock.
    ''' </summary>
    Private Sub AddRemiseEnStock()

        Dim RemiseStockLabel As Label
        Dim RemiseStockCheck As DataGridViewCheckBoxColumn
        Dim RemiseStockButton As Button

        RemiseStockLabel = New Label
        RemiseStockCheck = New DataGridViewCheckBoxColumn
        RemiseStockButton = New Button
        ' The grid is stored in a form-level field rather than a local, so the resize and confirm
        ' handlers can reach it.
        RemiseStockGridView = New DataGridView

        With RemiseStockLabel
            .Name = "RemiseStockLabel"
            .BackColor = Color.Transparent
            .ForeColor = Color.White
            .AutoSize = False
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "Cochez les livres remis en stock et cliquez sur Confirmer"
        End With

        ' The theme is applied first, so the settings that follow take precedence over any the
        ' theme also sets.
        ApplyRetourTheme(RemiseStockGridView)
        With RemiseStockGridView
            .Name = "RemiseStockGrid"
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
            ' Selection colours equal the normal colours, so selecting a row gives no visible
            ' highlight.
            .DefaultCellStyle.SelectionBackColor = .DefaultCellStyle.BackColor
            .DefaultCellStyle.SelectionForeColor = .ForeColor
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .MultiSelect = False
            .AllowUserToAddRows = False
            .RowHeadersVisible = False
        End With
        AddHandler RemiseStockGridView.Resize, AddressOf RemiseStockGridResize

        With RemiseStockButton
            .Name = "RemiseStockButton"
            .Text = "CONFIRMER"
            .UseVisualStyleBackColor = True
            .FlatStyle = FlatStyle.System
        End With

        AddHandler RemiseStockButton.Click, AddressOf RemiseStockConfirm

        ' The Tag records which view the panel is currently showing.
        PaneauInventaire.Tag = "Remise"

        PaneauInventaire.Controls.AddRange(New Control() {RemiseStockLabel, RemiseStockGridView, RemiseStockButton, BackHomeInventaire})

        ' Like the inventory query, this keys on each book's latest move (highest MovesID). A book
        ' appears only if that latest move has StatusID 5.
        BookData = Biblio.BookFillDataset("SELECT Book.BookID AS ID, Book.BookTitle AS Titre, Author.AuthorName AS Auteur, Book.BookEditor AS Editeur, Book.BookLocation AS Emplacement, Book.BookCotation AS Cotation FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Status ON Moves.StatusID = Status.StatusID LEFT JOIN Emprunteur ON Moves.EmprunteurID = Emprunteur.EmprunteurID WHERE Moves.StatusID = 5")
        RemiseStockGridView.DataSource = BookData.Tables(0).DefaultView


        With RemiseStockCheck
            .HeaderText = ""
            ' The checkbox width is two sixty-fourths of ReturnTable's width, minus one. For a
            ' width of 640: 640 / 64 * 2 - 1 = 19.
            .Width = ReturnTable.Width / 64 * 2 - 1
            .Name = "Check"
            .ReadOnly = False
        End With

        ' Indexes 0 to 5 are the six bound query columns. They are locked before the checkbox
        ' column is inserted, because after the Insert they shift to 1 to 6. That leaves the
        ' checkbox as the only editable column.
        RemiseStockGridView.Columns(0).ReadOnly = True
        RemiseStockGridView.Columns(1).ReadOnly = True
        RemiseStockGridView.Columns(2).ReadOnly = True
        RemiseStockGridView.Columns(3).ReadOnly = True
        RemiseStockGridView.Columns(4).ReadOnly = True
        RemiseStockGridView.Columns(5).ReadOnly = True
        RemiseStockGridView.Columns.Insert(0, RemiseStockCheck)

        ' Runs the resize handler once directly, so the layout is applied right away instead of
        ' waiting for the first Resize event.
        RemiseStockGridResize(RemiseStockGridView, New System.EventArgs)


    End Sub

End Class
