' Declares the form's panels, book tab control with two pages, and borrowing group boxes as
' WithEvents fields so Handles clauses elsewhere in Form1 can bind to them.
Imports System.Data.SQLite
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Soap
Imports SD = System.Drawing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variable"

#Region "Fenêtre"
    ''' <summary>
    ''' Reassigning a WithEvents field moves its Handles-bound handlers from the old control to the
    ''' new one.
    ''' </summary>
    Private WithEvents PaneauAuteur As Panel
    Private WithEvents PaneauTableau As Panel
    Private WithEvents PaneauEmprunt As Panel
    Private WithEvents PaneauInventaire As Panel
    Private WithEvents TabLivre As TabControl
    Private WithEvents LivrePage1 As TabPage
    Private WithEvents LivrePage2 As TabPage

    Private WithEvents BorrowedGroupBook As GroupBox
    Private WithEvents BorrowedGroupEmprunt As GroupBox


#End Region


#End Region

End Class
