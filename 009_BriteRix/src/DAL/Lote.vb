Namespace DAL
Partial Class Lote
End Class
End Namespace
