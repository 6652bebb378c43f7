''' <summary>
''' Code-behind for the frames page; it adds no members to the base Page class.
''' </summary>
Public Class framesPage
    Inherits System.Web.UI.Page

End Class
