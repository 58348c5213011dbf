Namespace DAL
Partial Class LoteEstado
End Class
End Namespace
