Namespace DAL
Partial Class Ficheiro
End Class
End Namespace
