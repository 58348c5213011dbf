' Nested data classes form a tree: a PReq holds Cla entries, each Cla holds Func entries, and each
' Func holds Linha entries. Each class has an empty constructor, so instances can be built and
' then filled property by property. The other constructors set every property at once. The lists
' passed in are kept as the same references, not copied.
Namespace EXP_Pessoal_IGEFE
    'classes auxiliares para construir o JSON

    Public Class Linha
        Public Property tp_valor As String
        Public Property abo_des As String
        Public Property valor As Double
        ''' <summary>
        ''' A whole-number rate, so fractional percentages cannot be held here.
        ''' </summary>
        Public Property tx_perc As Integer
        Public Sub New()

        End Sub
        Public Sub New(tpvalor As String, abodes As String, valor As Double, txperc As Integer)
            tp_valor = tpvalor
            abo_des = abodes
            Me.valor = valor
            tx_perc = txperc
        End Sub
    End Class
    Public Class Func
        Public Property nif As Integer
        Public Property tp_func As String
        Public Property linhas As List(Of Linha)
        Public Sub New()

        End Sub
        Public Sub New(nif As Integer, tpfunc As String, linhas As List(Of Linha))
            Me.nif = nif
            tp_func = tpfunc
            ' The caller's list is shared, so later additions to it also show up in this Func.
            Me.linhas = linhas
        End Sub
    End Class
    Public Class Cla
        Public Property ce As String
        Public Property fofi As String
        Public Property ativ As String
        Public Property medida As String
        Public Property func As List(Of Func)

        Public Sub New()

        End Sub
        Public Sub New(ce As String, fofi As String, ativ As String, medida As String, func As List(Of Func))
            Me.ce = ce
            ' Only this constructor trims fofi to its first three characters, so "12345" becomes
            ' "123" and shorter text is kept whole. Setting the property directly does not trim.
            Me.fofi = Left(fofi, 3)
            Me.ativ = ativ
            Me.medida = medida
            Me.func = func
        End Sub
    End Class
    Public Class PReq
        Public Property n_req As String
        Public Property tp_req As String
        Public Property clas As List(Of Cla)
        Public Sub New()

        End Sub
        Public Sub New(nreq As String, tpreq As String, clas As List(Of Cla))
            n_req = nreq
            tp_req = tpreq
            ' The list is kept as the same reference, so changes the caller makes after
            ' construction show up here.
            Me.clas = clas
        End Sub
    End Class
End Namespace
