Partial Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form

End Class
