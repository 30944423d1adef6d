Partial Class WebSites
    Inherits System.Windows.Forms.Form

End Class
