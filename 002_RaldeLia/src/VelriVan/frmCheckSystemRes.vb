' frmCheckSystemRes is declared here as a friend class with no members.
Namespace VelriVan
    Friend Class frmCheckSystemRes
    End Class
End Namespace
