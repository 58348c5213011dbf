Namespace DAL
Partial Class FicheiroArquivo
End Class
End Namespace
