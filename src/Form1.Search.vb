' Runs a weighted full-text search over authors, books or borrowers and redraws the results panel
' PaneauRecherche as one page of links, labels and, for borrowers, book grids. SearchResult first
' removes the controls a previous call drew, recognised by a tag whose third underscore part is
' ToDelete, then runs the branch named by the checked radio button in that panel. In each branch,
' every qualifying search word adds one SQL fragment per searched field, each with a fixed weight.
' The fragments are joined by UNION ALL, summed per name and ordered by total score, and a second
' query per drawn row fetches the details shown. The page links call SearchResult again with a
' shifted offset and the MaxValue already found, so relevance percentages stay relative to the
' same top score across pages.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Recherche globale"

    ''' <summary>
    ''' Offset is the SQL OFFSET of the page to draw, and MaxValue is the score that reads as 100 %;
    ''' a caller passing 0 lets the first row drawn set it. The page links re-enter with that same
    ''' MaxValue, so a top score of 2.1 found on page one makes a 1.05 on page two read 50 %.
    ''' Nothing is returned: the result is the set of controls added to PaneauRecherche and the
    ''' shared BookData dataset, which every search overwrites.
    ''' </summary>
    Private Sub SearchResult(MaxValue As Single, Offset As Integer)

        ' Processes pending window messages before the panel is torn down and rebuilt, so queued
        ' paints and input are handled first.
        Application.DoEvents()

        'With the SQL request below, we can theorically search for Author, books, Emprunteur and everything completly fondue

        Dim Requete As String
        ' Holds the search text split on single spaces. Consecutive spaces yield empty entries,
        ' and the length tests below drop them.
        Dim ArrayToFill() As String
        ' Row counter for the page being drawn. It starts at 1, goes into every tag built below
        ' and caps how many rows are drawn. The borrower branch relies on this starting value
        ' without resetting it.
        Dim Count As Integer = 1
        ' InfoDs receives the per-row detail query and EmpruntDs a borrower's book list; both are
        ' replaced on each drawn row.
        Dim InfoDs, EmpruntDs As DataSet
        ' Set once any book category adds a fragment and never reset inside the word loop, so its
        ' state after the first word holds for every later word.
        Dim HasNewResult As Boolean = False

        'On verifie si on recherche par auteur
        'Donc on check si le radioBouton de recherche d'auteur est coche ou non
        For N = PaneauRecherche.Controls.Count - 1 To 0 Step -1
            ' Untagged controls are kept in place.
            If Not String.IsNullOrEmpty(PaneauRecherche.Controls(N).Tag) Then
                If PaneauRecherche.Controls(N).Tag.ToString.Contains("ToDelete") Then
                    ' Tags built in this method all have the form Kind_Count_ToDelete. For
                    ' example, Title_3_ToDelete splits into Title, 3 and ToDelete, so the third
                    ' part marks the controls drawn by an earlier call.
                    If Split(PaneauRecherche.Controls(N).Tag, "_")(2) = "ToDelete" Then
                        ' Disposed once the event that called this search (maybe a click on
                        ' that very link) is over.
                        BeginInvoke(New MethodInvoker(AddressOf PaneauRecherche.Controls(N).Dispose))
                        ' Removal from the collection happens at once, so the new results are laid
                        ' out without the old ones; only the Dispose is deferred.
                        PaneauRecherche.Controls.RemoveAt(N)
                    End If
                End If
            End If
        Next

        ' Only a checked radio button selects a branch. With none checked, the method ends after
        ' the cleanup and leaves the panel with no results.
        For Each RadioBouton As RadioButton In PaneauRecherche.Controls.OfType(Of RadioButton)()
            If RadioBouton.Checked Then
                ' Dispatch is by the radio button's Name string, so the three cases must match
                ' those control names exactly.
                Select Case RadioBouton.Name
                    Case "AuthorSearch"
                        ' These checks run before LoadingPic is shown, so an early exit here has
                        ' no picture to hide.
                        If String.IsNullOrEmpty(SearchField.Text) Then
                            MsgBox("Le Champ de recherche ne peut être vide")
                            Exit Sub
                        End If

                        ' The length test applies to the whole text, so "ab cd" passes here and is
                        ' refused only later, when no single word reaches three characters.
                        If SearchField.Text.Length < 3 Then
                            MsgBox("Il faut 3 charactères au minimum pour lancer une recherche")
                            Exit Sub
                        End If

                        ' The picture is shown and DoEvents lets it paint before the queries below
                        ' occupy the UI thread.
                        LoadingPic.Visible = True
                        Application.DoEvents()

                        'We split the text
                        ArrayToFill = Split(SearchField.Text, " ")

                        ' Holds the search words in the order their @ParameterN names were
                        ' numbered. The list and ParameterCount grow together, so the Nth
                        ' qualifying word is both @Parameter(N-1) and the Nth entry.
                        Dim MyParameterList As New List(Of String)
                        Dim ParameterCount As Integer = 0

                        MyParameterList.Clear()
                        ' The outer query sums the weights of all fragment rows per author; the
                        ' inner fragments are appended below, each ending in UNION ALL.
                        Requete = "Select AuthorID, AuthorName, SUM(Matched) FROM ("

                        ' Each word of at least three characters adds three fragments sharing one
                        ' parameter: weight 1 for the name and 0.1 for each place. For "alpha be
                        ' gamma", only alpha and gamma count, as @Parameter0 and @Parameter1.
                        For N = 0 To ArrayToFill.Length - 1
                            If ArrayToFill(N).Length >= 3 Then

                                'At Max 3 weighted parameters
                                '1- SearchSource
                                Requete = Requete & "Select AuthorID, AuthorName, 1 AS Matched FROM AuthorSearch WHERE AuthorName MATCH @Parameter" & ParameterCount & " UNION ALL "

                                '2- BirthPlace
                                Requete = Requete & "SELECT AuthorID, AuthorName, 0.1 AS Matched FROM AuthorSearch WHERE AuthorBirthPlace MATCH @Parameter" & ParameterCount & " UNION ALL "

                                '3- DeathPlace
                                Requete = Requete & "SELECT AuthorID, AuthorName, 0.1 AS Matched FROM AuthorSearch WHERE AuthorDeathPlace MATCH @Parameter" & ParameterCount & " UNION ALL "

                                ' Incremented only after all three fragments, so they reuse the
                                ' same parameter name.
                                ParameterCount += 1
                                MyParameterList.Add(ArrayToFill(N))
                            End If
                        Next

                        ' A text made only of short words adds no fragment, and leaves no query to run.
                        If ParameterCount = 0 Then
                            MsgBox("Il faut 3 charactères au minimum pour lancer une recherche")
                            LoadingPic.Visible = False
                            Exit Sub
                        End If

                        ' Strips the last " UNION ALL ", which is 11 characters (space, UNION,
                        ' space, ALL, space), left by the final fragment. The ParameterCount test
                        ' above ensures at least one fragment exists, so the cut never reaches the
                        ' opening SELECT.
                        Requete = Requete.Substring(0, Requete.Length - 11)
                        ' Grouping by AuthorName adds up every fragment row carrying that name. An
                        ' author whose name matches two words and whose birth place matches a
                        ' third scores 1 + 1 + 0.1 = 2.1 and appears once. Ties on score are
                        ' ordered by name, so the order is fixed by score and name alone.
                        Requete = Requete & ") GROUP BY AuthorName ORDER BY SUM(Matched) DESC, AuthorName ASC " &
                            "LIMIT 10 OFFSET " & Offset & ";"


                        'FIRST: Get all IDs needed (with real count)
                        BookData = Biblio.BookFillDataset(Requete, MyParameterList)

                        ' Reset before drawing, so the tags and the Count < 10 cap start from the
                        ' first row.
                        Count = 1

                        ' With no row, two plain labels explain the empty result. They carry the
                        ' ToDelete tag so the next search removes them, and no next-page link
                        ' follows because the row count is not 10.
                        If BookData.Tables(0).Rows.Count <= 0 Then
                            Dim MyLabelTitle As New Label
                            With MyLabelTitle
                                .Tag = "Title_" & Count & "_ToDelete"
                                .Text = "Aucun résultat pour cette recherche d'auteur"
                            End With
                            Dim MyLabelInfo As New Label
                            With MyLabelInfo
                                .Tag = "Info_" & Count & "_ToDelete"
                                .Text = SearchField.Text & " ne retourne rien"
                            End With
                            PaneauRecherche.Controls.AddRange(New Control() {MyLabelTitle, MyLabelInfo})
                        End If

                        ' Ligne(2) is the summed score and Ligne(0) the ID used for the detail
                        ' query and in the control names.
                        For Each Ligne As DataRow In BookData.Tables(0).Rows
                            Application.DoEvents()

                            ' Count runs from 1 to 9 here, so a tenth fetched row is read but not
                            ' drawn.
                            If Count < 10 Then
                                ' The first row holds the page's highest score because of the
                                ' descending order. Once MaxValue is set, it is not replaced, so
                                ' later pages reuse it.
                                If Count = 1 And MaxValue = 0 Then
                                    ' we set the max possible value
                                    MaxValue = Ligne(2)
                                End If

                                ' A second lookup fetches the author's full row by ID. Its columns
                                ' are read by position (1 for the name, 3 and 5 for the places),
                                ' so this depends on the Author table's column order.
                                InfoDs = Biblio.BookFillDataset("SELECT * FROM Author WHERE AuthorID = '" & Ligne(0) & "';")

                                'Title, This label will have a link that will allow you to show the current author
                                Dim LinkToAuthor As New LinkLabel
                                With LinkToAuthor
                                    .Tag = "Title_" & Count & "_ToDelete"
                                    ' The control's Name carries the author ID, so the click
                                    ' handler can tell which author was clicked from the sender.
                                    .Name = Ligne(0)
                                    .Text = InfoDs.Tables(0).Rows(0)(1)
                                End With
                                AddHandler LinkToAuthor.LinkClicked, AddressOf LinkToAuteur

                                Dim InfoUser As New Label
                                With InfoUser
                                    .Tag = "Info_" & Count & "_ToDelete"
                                    .Name = "Lbl2_" & Ligne(0)
                                    .Text = "Lieu de Naissance : " & InfoDs.Tables(0).Rows(0)(3) & "     --     Lieu de Décès : " & InfoDs.Tables(0).Rows(0)(5)
                                End With

                                Dim PertinenceLabel As New Label
                                With PertinenceLabel
                                    .Tag = "Pertinence_" & Count & "_ToDelete"
                                    .Name = "Lbl3_" & Ligne(0)
                                    ' Relevance is the row score divided by MaxValue, as a
                                    ' percentage rounded by Math.Round's default banker's
                                    ' rounding. For example, 1.05 over 2.1 shows 50 %, and a ratio
                                    ' of exactly 62.5 would show 62 %.
                                    .Text = "Pertinence : " & Math.Round(((Convert.ToSingle(Ligne(2)) / MaxValue) * 100F)) & " %"
                                    .TextAlign = ContentAlignment.MiddleRight
                                End With

                                ' No Location or Size is set here, so where the three controls
                                ' appear is left to PaneauRecherche.
                                PaneauRecherche.Controls.AddRange(New Control() {LinkToAuthor, InfoUser, PertinenceLabel})
                                ' Counted only for drawn rows, so after the loop Count is one more
                                ' than the rows shown; it is reused in the page-link tags.
                                Count += 1
                            End If
                        Next

                        ' A tenth row means there is more to show, and only then is the next-page
                        ' link offered. The step of 9 matches the nine rows drawn per page.
                        If BookData.Tables(0).Rows.Count = 10 Then
                            Dim NextPageLink As New LinkLabel
                            With NextPageLink
                                .Tag = "NextPage_" & Count & "_ToDelete"
                                .Name = "MoreValue"
                                .Text = "Page Suivante >"
                                .TextAlign = ContentAlignment.MiddleRight
                            End With
                            ' The lambda captures MaxValue after the loop has set it, so the next
                            ' page keeps the same 100 % reference. Offset + 9 starts the next page
                            ' at the tenth row fetched here, the one that was not drawn.
                            AddHandler NextPageLink.LinkClicked, Sub(sender, e) SearchResult(MaxValue, Offset + 9)
                            PaneauRecherche.Controls.Add(NextPageLink)
                        End If

                        ' An Offset above 8 means this is not the first page, since the first page
                        ' has offset 0 and each step is 9. For example, Offset 18 gives a previous
                        ' link back to 9.
                        If Offset > 8 Then
                            Dim PreviousPageLink As New LinkLabel
                            With PreviousPageLink
                                .Tag = "PreviousPage_" & Count & "_ToDelete"
                                .Name = "LessValue"
                                .Text = "< Page Précédente"
                                .TextAlign = ContentAlignment.MiddleLeft
                            End With
                            AddHandler PreviousPageLink.LinkClicked, Sub(sender, e) SearchResult(MaxValue, Offset - 9)
                            PaneauRecherche.Controls.Add(PreviousPageLink)
                        End If


                        ' Hidden on the normal path; the early exit that runs after the picture is
                        ' shown hides it itself.
                        LoadingPic.Visible = False

                    'Si on recherche par titre
                    Case "BookSearch"
                        If String.IsNullOrEmpty(SearchField.Text) Then
                            MsgBox("Le Champ de recherche ne peut être vide")
                            Exit Sub
                        End If

                        ' Text shorter than three characters is still accepted when it is one or
                        ' two digits. Like "#" matches exactly one digit, so "7" and "42" pass
                        ' while "ab" and "4a" do not.
                        If SearchField.Text.Length < 3 And Not SearchField.Text Like ("#") And Not SearchField.Text Like ("##") Then
                            MsgBox("Il faut 3 charactères au minimum pour lancer une recherche" & vbCrLf & "ou un identifiant de Livre")
                            Exit Sub
                        End If

                        LoadingPic.Visible = True
                        Application.DoEvents()

                        'We split the text
                        ArrayToFill = Split(SearchField.Text, " ")

                        ' The parameter list and the counter stay paired as in the author branch.
                        Dim MyParameterList As New List(Of String)
                        Dim ParameterCount As Integer = 0

                        MyParameterList.Clear()
                        ' The outer query sums weights per book title over the fragments appended
                        ' below.
                        Requete = "SELECT BookID, BookTitle, SUM(Matched) FROM ("

                        For N = 0 To ArrayToFill.Length - 1
                            ' The word filter mirrors the text check above: a word qualifies with
                            ' three characters or more, or as a one- or two-digit number, so "tome
                            ' 2" keeps both words.
                            If ArrayToFill(N).Length >= 3 Or ArrayToFill(N) Like ("#") Or ArrayToFill(N) Like ("##") Then

                                'At Max 15 weighted parameters
                                '    2 x Coef       1 x Coef
                                '1- BookTitle --> BookChildTitle
                                If SearchCategoryTitle.Tag = "True" Then
                                    ' The category controls' Tag strings act as switches: only an
                                    ' exact "True" adds the fragment.
                                    Requete = Requete & "SELECT BookID, BookTitle, 1 AS Matched FROM BookSearch WHERE BookTitle MATCH @Parameter" & ParameterCount & " UNION ALL "
                                    ' Records that at least one category contributed, which keeps
                                    ' the fallback list below from being added.
                                    HasNewResult = True
                                End If

                                '2- BookResume
                                If SearchCategoryResume.Tag = "True" Then
                                    ' Résumé matches weigh 0.01, so a single title hit (1)
                                    ' outweighs a hundred résumé hits.
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.01 AS Matched FROM BookSearch WHERE BookResume MATCH @Parameter" & ParameterCount & " UNION ALL "
                                    HasNewResult = True
                                End If

                                '3- BookTags
                                If SearchCategoryTag.Tag = "True" Then
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.2 AS Matched FROM BookSearch WHERE BookTags MATCH @Parameter" & ParameterCount & " UNION ALL "
                                    HasNewResult = True
                                End If

                                '3a- BookchildTags
                                If SearchCategoryChildTag.Tag = "True" Then
                                    ' Tags and child tags are separate fragments, so a word found
                                    ' in both adds 0.4.
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.2 AS Matched FROM BookSearch WHERE BookChildTags MATCH @Parameter" & ParameterCount & " UNION ALL "
                                    HasNewResult = True
                                End If


                                ' With no category switched on, HasNewResult stays False for the
                                ' whole loop, and every word gets the full fallback of thirteen
                                ' fragments across the indexed fields. That list includes BookID,
                                ' where a one- or two-digit word can match the identifier.
                                If HasNewResult = False Then
                                    'Because sometimes, even if the checkbox is checked, no value have been taken into acount !
                                    'If that happen, we want to avoid zero result in the research

                                    '1- BookTitle                                          --> BookChildTitle
                                    Requete = Requete & "SELECT BookID, BookTitle, 1 AS Matched FROM BookSearch WHERE BookTitle MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '2- AuthorName
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.5 AS Matched FROM BookSearch WHERE AuthorName MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '4- BookEditor
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.2 AS Matched FROM BookSearch WHERE BookEditor MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '5- GenreName
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.05 AS Matched FROM BookSearch WHERE GenreName MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '6- BookTags
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.2 AS Matched FROM BookSearch WHERE BookTags MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '6a- BookchildTags
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.2 AS Matched FROM BookSearch WHERE BookChildTags MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '7- BookReference
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.5 AS Matched FROM BookSearch WHERE BookReference MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '8- BookLocation
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.1 AS Matched FROM BookSearch WHERE BookLocation MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '8- BookCotation
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.2 AS Matched FROM BookSearch WHERE BookCotation MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '9- BookResume
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.01 AS Matched FROM BookSearch WHERE BookResume MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '10- FondName
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.05 AS Matched FROM BookSearch WHERE FondName MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '11- StateName
                                    Requete = Requete & "SELECT BookID, BookTitle, 0.05 AS Matched FROM BookSearch WHERE StateName MATCH @Parameter" & ParameterCount & " UNION ALL "

                                    '12-BookID
                                    Requete = Requete & "SELECT BookID, BookTitle, 1 AS Matched FROM BookSearch WHERE BookID MATCH @Parameter" & ParameterCount & " UNION ALL "
                                End If


                                ' Counted after all fragments for this word, so they share one
                                ' parameter name.
                                ParameterCount += 1
                                MyParameterList.Add(ArrayToFill(N))
                            End If

                        Next

                        ' A text made only of short words adds no fragment, and leaves no query to run.
                        If ParameterCount = 0 Then
                            ' Reached when no word qualifies, as with "ab cd". LoadingPic is
                            ' already shown at this point, so it is hidden before leaving.
                            MsgBox("Il faut 3 charactères au minimum pour lancer une recherche" & vbCrLf & "ou un identifiant de Livre")
                            LoadingPic.Visible = False
                            Exit Sub
                        End If
                        ' Same 11-character trim of the trailing " UNION ALL " as in the author
                        ' branch.
                        Requete = Requete.Substring(0, Requete.Length - 11)
                        ' Scores are summed per title. For example, a title hit from one word (1),
                        ' a tag hit from the same word (0.2) and a title hit from a second word
                        ' (1) give 2.2.
                        Requete = Requete & ") GROUP BY BookTitle ORDER BY SUM(Matched) DESC, BookTitle ASC " &
                            " LIMIT 10 OFFSET " & Offset & ";"

                        'FIRST: Get all IDs needed (with real count)
                        BookData = Biblio.BookFillDataset(Requete, MyParameterList)

                        ' Reset so the tags and the nine-row cap start at row 1.
                        Count = 1
                        ' An empty result draws the two explanatory labels and, since 0 is not 10,
                        ' no next-page link.
                        If BookData.Tables(0).Rows.Count <= 0 Then
                            Dim MyLabelTitle As New Label
                            With MyLabelTitle
                                .Tag = "Title_" & Count & "_ToDelete"
                                .Text = "Aucun résultat pour cette recherche de livre"
                            End With
                            Dim MyLabelInfo As New Label
                            With MyLabelInfo
                                .Tag = "Info_" & Count & "_ToDelete"
                                .Text = SearchField.Text & " ne retourne rien"
                            End With
                            PaneauRecherche.Controls.AddRange(New Control() {MyLabelTitle, MyLabelInfo})
                        End If

                        For Each Ligne As DataRow In BookData.Tables(0).Rows
                            Application.DoEvents()

                            If Count < 10 Then
                                ' MaxValue is set from the first row only while it is still 0, as
                                ' in the author branch.
                                If Count = 1 And MaxValue = 0 Then
                                    ' we set the max possible value
                                    MaxValue = Ligne(2)
                                End If

                                ' Detail lookup by book ID. The LEFT JOINs keep the book's row
                                ' even when it has no matching author or genre, in which case
                                ' those columns are null. Columns are read by position: 0 title, 1
                                ' author, 2 editor, 3 genre.
                                InfoDs = Biblio.BookFillDataset("SELECT Book.BookTitle, Author.AuthorName, Book.BookEditor, " &
                                    "Genre.GenreName FROM Book LEFT JOIN Author " &
                                    "ON Book.BookAuthorID = Author.AuthorID " &
                                    "LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID WHERE " &
                                    "BookID = '" & Ligne(0) & "';")

                                'Title, This label will have a link that will allow you to show the current book
                                Dim LinkToBook As New LinkLabel
                                With LinkToBook
                                    .Tag = "Title_" & Count & "_ToDelete"
                                    ' The book ID goes in Name so the click handler can identify
                                    ' the book from the sender.
                                    .Name = Ligne(0)
                                    .Text = InfoDs.Tables(0).Rows(0)(0)
                                End With
                                AddHandler LinkToBook.LinkClicked, AddressOf LinkToLivre

                                Dim InfoBook As New Label
                                With InfoBook
                                    .Tag = "Info_" & Count & "_ToDelete"
                                    .Name = "Lbl2_" & Ligne(0)
                                    .Text = "Auteur : " & InfoDs.Tables(0).Rows(0)(1) & "     --     Editeur : " & InfoDs.Tables(0).Rows(0)(2) &
                                        "     --     Genre : " & InfoDs.Tables(0).Rows(0)(3)
                                End With

                                Dim PertinenceLabel As New Label
                                With PertinenceLabel
                                    .Tag = "Pertinence_" & Count & "_ToDelete"
                                    .Name = "Lbl3_" & Ligne(0)
                                    .Text = "Pertinence : " & Math.Round(((Convert.ToSingle(Ligne(2)) / MaxValue) * 100F)) & " %"
                                    .TextAlign = ContentAlignment.MiddleRight
                                End With

                                PaneauRecherche.Controls.AddRange(New Control() {LinkToBook, InfoBook, PertinenceLabel})
                                Count += 1
                            End If
                        Next

                        ' The same paging rules as the author branch apply: a full ten rows means
                        ' more follow, and the step is 9.
                        If BookData.Tables(0).Rows.Count = 10 Then
                            Dim NextPageLink As New LinkLabel
                            With NextPageLink
                                .Tag = "NextPage_" & Count & "_ToDelete"
                                .Name = "MoreValue"
                                .Text = "Page Suivante >"
                                .TextAlign = ContentAlignment.MiddleRight
                            End With
                            AddHandler NextPageLink.LinkClicked, Sub(sender, e) SearchResult(MaxValue, Offset + 9)
                            PaneauRecherche.Controls.Add(NextPageLink)
                        End If

                        If Offset > 8 Then
                            Dim PreviousPageLink As New LinkLabel
                            With PreviousPageLink
                                .Tag = "PreviousPage_" & Count & "_ToDelete"
                                .Name = "LessValue"
                                .Text = "< Page Précédente"
                                .TextAlign = ContentAlignment.MiddleLeft
                            End With
                            AddHandler PreviousPageLink.LinkClicked, Sub(sender, e) SearchResult(MaxValue, Offset - 9)
                            PaneauRecherche.Controls.Add(PreviousPageLink)
                        End If

                        LoadingPic.Visible = False


                    'L'emprunteur n'a pas de recherche full-Text
                    Case "UserSearch"

                        If String.IsNullOrEmpty(SearchField.Text) Then
                            MsgBox("Le Champ de recherche ne peut être vide")
                            Exit Sub
                        End If

                        ' There is no digit exception here: borrower text needs at least three
                        ' characters.
                        If SearchField.Text.Length < 3 Then
                            MsgBox("Il faut 3 charactères au minimum pour lancer une recherche")
                            Exit Sub
                        End If

                        LoadingPic.Visible = True
                        Application.DoEvents()

                        'We split the text
                        ArrayToFill = Split(SearchField.Text, " ")

                        Dim MyParameterList As New List(Of String)
                        Dim ParameterCount As Integer = 0

                        MyParameterList.Clear()
                        ' EmprunteurName is built in each fragment as first name, a space, then
                        ' name, and the outer query groups on that string.
                        Requete = "SELECT EmprunteurID, EmprunteurName, SUM(Matched) FROM ("

                        For N = 0 To ArrayToFill.Length - 1
                            ' Each word adds six fragments. A word matching the surname and a
                            ' BookTitle in the same index scores 0.8 + 1 = 1.8, while a class
                            ' match alone scores 0.1.
                            If ArrayToFill(N).Length >= 3 Then

                                'At Max 6 weighted parameters
                                Requete = Requete & "SELECT EmprunteurID, FirstName || ' ' || Name AS EmprunteurName, 0.8 AS Matched FROM EmprunteurSearch WHERE Name MATCH @Parameter" & ParameterCount & " UNION ALL "
                                Requete = Requete & "SELECT EmprunteurID, FirstName || ' ' || Name AS EmprunteurName, 0.4 AS Matched FROM EmprunteurSearch WHERE FirstName MATCH @Parameter" & ParameterCount & " UNION ALL "
                                Requete = Requete & "SELECT EmprunteurID, FirstName || ' ' || Name AS EmprunteurName, 0.4 AS Matched FROM EmprunteurSearch WHERE Pseudo MATCH @Parameter" & ParameterCount & " UNION ALL "
                                Requete = Requete & "SELECT EmprunteurID, FirstName || ' ' || Name AS EmprunteurName, 0.1 AS Matched FROM EmprunteurSearch WHERE Classe MATCH @Parameter" & ParameterCount & " UNION ALL "
                                Requete = Requete & "SELECT EmprunteurID, FirstName || ' ' || Name AS EmprunteurName, 0.1 AS Matched FROM EmprunteurSearch WHERE Role MATCH @Parameter" & ParameterCount & " UNION ALL "
                                Requete = Requete & "SELECT EmprunteurID, FirstName || ' ' || Name AS EmprunteurName, 1 AS Matched FROM EmprunteurSearch WHERE BookTitle MATCH @Parameter" & ParameterCount & " UNION ALL "

                                ParameterCount += 1
                                MyParameterList.Add(ArrayToFill(N))
                            End If
                        Next

                        ' A text made only of short words adds no fragment, and leaves no query to run.
                        If ParameterCount = 0 Then
                            MsgBox("Il faut 3 charactères au minimum pour lancer une recherche")
                            LoadingPic.Visible = False
                            Exit Sub
                        End If
                        ' Same trim of the trailing " UNION ALL ".
                        Requete = Requete.Substring(0, Requete.Length - 11)
                        ' Pages here hold three borrowers. LIMIT 4 with Count < 4 draws at most
                        ' three, and a fourth row brings the next-page link with a step of 3.
                        ' Grouping is by the built full name, so borrowers sharing one are merged.
                        Requete = Requete & ") GROUP BY EmprunteurName ORDER BY SUM(Matched) DESC, EmprunteurName ASC LIMIT 4 OFFSET " & Offset & ";"

                        'FIRST: Get all IDs needed (with real count)
                        BookData = Biblio.BookFillDataset(Requete, MyParameterList)


                        ' Count is not reset in this branch and still holds 1 from its
                        ' declaration; the tags and the Count < 4 cap rely on that.
                        If BookData.Tables(0).Rows.Count <= 0 Then
                            Dim MyLabelTitle As New Label
                            With MyLabelTitle
                                .Tag = "EmprunteurName_" & Count & "_ToDelete"
                                .Text = "Aucun résultat pour cette recherche d'emprunteur"
                            End With
                            Dim MyLabelInfo As New Label
                            With MyLabelInfo
                                .Tag = "EmprunteurInfo_" & Count & "_ToDelete"
                                .Text = SearchField.Text & " ne retourne rien"
                            End With
                            PaneauRecherche.Controls.AddRange(New Control() {MyLabelTitle, MyLabelInfo})
                        End If

                        For Each Ligne As DataRow In BookData.Tables(0).Rows
                            Application.DoEvents()

                            ' At most three borrowers are drawn per page, each with its own grid.
                            If Count < 4 Then
                                If Count = 1 And MaxValue = 0 Then
                                    ' we set the max possible value
                                    MaxValue = Ligne(2)
                                End If

                                ' The display name is Name, a space, then FirstName. When both are
                                ' empty strings the result is a lone space, which NULLIF turns to
                                ' null so COALESCE falls back to Pseudo. The LEFT JOIN keeps
                                ' borrowers without a role.
                                InfoDs = Biblio.BookFillDataset("SELECT COALESCE(NULLIF(Emprunteur.Name || ' ' || Emprunteur.FirstName, ' '), Pseudo), Role.RoleName, Emprunteur.Classe " &
                                    "FROM Emprunteur LEFT JOIN Role ON Emprunteur.RoleID = Role.RoleID " &
                                    "WHERE Emprunteur.EmprunteurID = '" & Ligne(0) & "';")

                                Dim LinkToEmprunteur As New LinkLabel
                                With LinkToEmprunteur
                                    .Tag = "EmprunteurName_" & Count & "_ToDelete"
                                    .Name = Ligne(0)
                                    .Text = InfoDs.Tables(0).Rows(0)(0)
                                End With

                                Dim InfoEmprunteur As New Label
                                With InfoEmprunteur
                                    .Tag = "EmprunteurInfo_" & Count & "_ToDelete"
                                    .Name = "Lbl2_" & Ligne(0)
                                    .Text = "Role : " & InfoDs.Tables(0).Rows(0)(1) & "     --     Classe : " & InfoDs.Tables(0).Rows(0)(2)
                                End With


                                Dim PertinenceLabel As New Label
                                With PertinenceLabel
                                    .Tag = "EmprunteurPertinence_" & Count & "_ToDelete"
                                    .Name = "Lbl3_" & Ligne(0)
                                    .Text = "Pertinence : " & Math.Round(((Convert.ToSingle(Ligne(2)) / MaxValue) * 100F)) & " %"
                                    .TextAlign = ContentAlignment.MiddleRight
                                End With

                                ' Holds the borrower's book grid, which is docked to fill it, so
                                ' the panel's size sets the grid's size.
                                Dim PanelTable As New Panel

                                With PanelTable
                                    .Tag = "Emprunts_" & Count & "_ToDelete"
                                    .Name = "Pnl1_" & Ligne(0)
                                    .AutoScroll = True
                                    .BorderStyle = BorderStyle.Fixed3D
                                End With

                                ' Layout fires when the panel's children or bounds change. The
                                ' handler resets the font of the grid inside it, using FindNewSize
                                ' with 8.25 as the desired size and PaneauRecherche as the
                                ' reference.
                                AddHandler PanelTable.Layout, New LayoutEventHandler(Sub(sender, e)
                                                                                         'This code will execute everytime the control is changed

                                                                                         Dim MyTmpPanel As Panel = sender
                                                                                         ' Skipped while the form is minimized or the results
                                                                                         ' panel is hidden, and while the panel has no child
                                                                                         ' yet.
                                                                                         If MyTmpPanel.Controls.Count > 0 And WindowState <> FormWindowState.Minimized And
                                                                                        PaneauRecherche.Visible Then

                                                                                             For Each PanelParent As Control In MyTmpPanel.Controls
                                                                                                 If Not String.IsNullOrEmpty(PanelParent.Tag) Then
                                                                                                     If PanelParent.Tag.ToString.Contains("ToDelete") Then

                                                                                                         ' Only children whose tag starts with TableEmprunt
                                                                                                         ' get the new font; that tag is set on the grid
                                                                                                         ' created below.
                                                                                                         Select Case Split(PanelParent.Tag, "_")(0)

                                                                                                             Case "TableEmprunt"
                                                                                                                 With PanelParent
                                                                                                                     .Font = New Font(PanelParent.Font.Name, FindNewSize(DesiredSize:=8.25, sender:=PaneauRecherche))
                                                                                                                 End With

                                                                                                         End Select

                                                                                                     End If
                                                                                                 End If
                                                                                             Next
                                                                                         End If
                                                                                     End Sub)

                                ' The panel joins PaneauRecherche before its grid exists, so
                                ' adding the grid later raises Layout with the panel already
                                ' placed, and the font rule then applies to the grid.
                                PaneauRecherche.Controls.AddRange(New Control() {LinkToEmprunteur, InfoEmprunteur, PertinenceLabel, PanelTable})

                                'This code pick the last taken books from the current borrower
                                EmpruntDs = Biblio.BookFillDataset("SELECT Book.BookID AS ID, Book.BookTitle AS Titre, Author.AuthorName AS Auteur, " &
                                    "Book.BookEditor AS Editeur, Genre.GenreName AS Genre, Moves.MoveDate AS Date FROM Book " &
                                    "INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) " &
                                    "LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID " &
                                    "LEFT JOIN Status ON Moves.StatusID = Status.StatusID " &
                                    "LEFT JOIN Emprunteur ON Moves.EmprunteurID = Emprunteur.EmprunteurID " &
                                    "LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID " &
                                    "WHERE Moves.StatusID = 4 AND Emprunteur.EmprunteurID = '" & Ligne(0) & "';")

                                ' The dataset filled just above pairs each book with its single
                                ' latest move, the one with the highest MovesID. It keeps the book
                                ' only if that move has StatusID 4 and this borrower's ID, so a
                                ' book moved again afterwards by anyone leaves the list. The
                                ' aliases ID, Titre, Auteur, Editeur, Genre and Date become the
                                ' grid's column names.
                                Dim TableEmprunteur As New DataGridView
                                ' The theme is applied first, so the properties set below override
                                ' any of the same ones it sets.
                                Call ApplySearchTheme(TableEmprunteur)

                                With TableEmprunteur
                                    ' The tag starts with TableEmprunt so the panel's Layout
                                    ' handler can find this grid.
                                    .Tag = "TableEmprunt_" & Count & "_ToDelete"
                                    .Dock = DockStyle.Fill
                                    .Name = "Tbl1"
                                    .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells
                                    .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                                    .ReadOnly = True
                                    .AllowUserToAddRows = False
                                    .RowHeadersVisible = False
                                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                                    .Update()
                                End With

                                PanelTable.Controls.Add(TableEmprunteur)
                                ' Binding generates one column per query column in query order,
                                ' which the index-based column settings below depend on.
                                TableEmprunteur.DataSource = EmpruntDs.Tables(0).DefaultView

                                ' The ID column is hidden but still holds the value the
                                ' double-click handler reads by the name "ID".
                                TableEmprunteur.Columns(0).Visible = False

                                ' The visible columns share the grid width in 16 parts as 4, 4, 3,
                                ' 2 and 3, each less one pixel. For example, a 320-pixel grid
                                ' gives 79, 79, 59, 39 and 59, which is 315 in all.
                                TableEmprunteur.Columns(1).Width = (((TableEmprunteur.Width / 16) * 4) - 1)
                                TableEmprunteur.Columns(2).Width = (((TableEmprunteur.Width / 16) * 4) - 1)
                                TableEmprunteur.Columns(3).Width = (((TableEmprunteur.Width / 16) * 3) - 1)
                                TableEmprunteur.Columns(4).Width = (((TableEmprunteur.Width / 16) * 2) - 1)
                                TableEmprunteur.Columns(5).Width = (((TableEmprunteur.Width / 16) * 3) - 1)

                                ' Binding leaves a current row selected; clearing it shows the
                                ' grid with no highlighted row.
                                TableEmprunteur.ClearSelection()

                                ' Later size changes of the grid go to EmpruntTableauResize.
                                AddHandler TableEmprunteur.Resize, AddressOf EmpruntTableauResize
                                AddHandler TableEmprunteur.CellMouseDoubleClick, New DataGridViewCellMouseEventHandler(Sub(sender, e)
                                                                                                                          Dim MyTmpTable As DataGridView = sender
                                                                                                                          ' Row index −1 is the header row and column index −1
                                                                                                                          ' the row header, so only data cells open a book,
                                                                                                                          ' identified by the hidden ID cell converted with
                                                                                                                          ' CInt.
                                                                                                                          If e.RowIndex >= 0 AndAlso Not e.ColumnIndex < 0 Then
                                                                                                                              ShowBook(CInt(MyTmpTable.Rows(e.RowIndex).Cells("ID").Value))
                                                                                                                          End If
                                                                                                                      End Sub)

                                ' Incremented after the grid, so the grid's tag uses the same
                                ' number as the borrower's labels.
                                Count += 1

                            End If
                        Next

                        If BookData.Tables(0).Rows.Count = 4 Then
                            Dim NextPageLink As New LinkLabel
                            With NextPageLink
                                .Tag = "NextPage_" & Count & "_ToDelete"
                                .Name = "MoreValue"
                                .Text = "Page Suivante >"
                                .TextAlign = ContentAlignment.MiddleRight
                            End With
                            AddHandler NextPageLink.LinkClicked, Sub(sender, e) SearchResult(MaxValue, Offset + 3)
                            PaneauRecherche.Controls.Add(NextPageLink)
                        End If

                        ' An Offset above 2 means a page after the first, as pages here start at
                        ' 0, 3, 6 and so on. For example, Offset 6 links back to 3.
                        If Offset > 2 Then
                            Dim PreviousPageLink As New LinkLabel
                            With PreviousPageLink
                                .Tag = "PreviousPage_" & Count & "_ToDelete"
                                .Name = "LessValue"
                                .Text = "< Page Précédente"
                                .TextAlign = ContentAlignment.MiddleLeft
                            End With
                            AddHandler PreviousPageLink.LinkClicked, Sub(sender, e) SearchResult(MaxValue, Offset - 3)
                            PaneauRecherche.Controls.Add(PreviousPageLink)
                        End If

                        ' Hidden once the whole page, grids included, has been drawn.
                        LoadingPic.Visible = False

                End Select

            End If
        Next


    End Sub


#End Region

End Class
