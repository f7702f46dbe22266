Partial Class PipesSectionsRight
    Inherits System.Windows.Forms.Form

End Class
