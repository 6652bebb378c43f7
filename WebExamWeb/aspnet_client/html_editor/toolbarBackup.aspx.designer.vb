Namespace aspnet_client.html_editor

    Partial Public Class Toolbar
    End Class
End Namespace
