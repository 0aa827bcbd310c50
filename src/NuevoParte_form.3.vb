Partial Class NuevoParte_form
    Inherits System.Windows.Forms.Form

End Class
