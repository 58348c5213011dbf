Public Class FieldPositon
    Public X As Single
    Public Y As Single ' Note that your Y value will be invert if you write your doc in TOP left so
    Public Sub New(ByVal x As Single, ByVal y As Single)
        Me.X = x
        Me.Y = y
    End Sub
    ''' <summary>
    ''' Turns a Y measured from the top into one measured from the bottom. For example, pageHeight
    ''' 842 and Y 100 returns 742.
    ''' </summary>
    Public Function GetY(ByVal pageHeight As Single) As Single
        Return (pageHeight - Y)
    End Function
End Class

''' <summary>
''' Horizontal positions of the three certificate table columns.
''' </summary>
Public Class TabelaCertificadoPrinterPositionHelper

    Public Property DominioDeFormacaoPosition As Single
    Public Property ClassificacaoPosition As Single
    Public Property CargaHorariaPosition As Single


    Public Sub New(ByVal dominioDeFormacaoPosition As Single, ByVal classificacaoPosition As Single, ByVal cargaHorariaPosition As Single)
        Me.DominioDeFormacaoPosition = dominioDeFormacaoPosition
        Me.ClassificacaoPosition = classificacaoPosition
        Me.CargaHorariaPosition = cargaHorariaPosition
    End Sub
End Class
