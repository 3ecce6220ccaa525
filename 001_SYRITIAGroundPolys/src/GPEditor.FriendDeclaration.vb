Partial Friend Class GPEditor
    Inherits System.Windows.Forms.Form

End Class
