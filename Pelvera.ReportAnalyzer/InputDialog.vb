''' <summary>
''' Declares a class that is visible only inside its own assembly.
''' </summary>
Friend Class InputDialog

End Class
