' Maps a school year to a catalogue of official equivalence/frequency exam subjects for ensino
' básico, grouped by teaching level. A factory picks the catalogue class for the year. Each year
' class inherits from the one before it, so its constructor first lets the parent fill the
' dictionaries and then replaces or patches them. Callers read one level through
' DaProvasOficiaisDoNivel or the whole nested dictionary through GeraDicionarioProvasOficiais.
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.ProvasEquivFreq
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections


Namespace EnsinoBasico.ProvasEquivFreq.ProvasPorAnoLectivo
  
  Friend Class ProvasAnoLectivoFactory



#Region "Provas Equiv/Freq. Ensino Basico por ano lectivo"

    ''' <summary>
    ''' The year picks the class, and dl55 only matters for 2020. 2020 with dl55 False gets
    ''' ProvasAnoLectivo2018, while 2020 with True and any year from 2021 get ProvasAnoLectivo2020.
    ''' Years before 2015 fall to the base class, whose catalogue is empty and whose AnoLectivo is
    ''' 0.
    ''' </summary>
    Friend Shared Function GetProvas(AnoLectivo As Integer, dl55 As Boolean) As IProvasAnoLectivo
      Select Case AnoLectivo
        Case 2015
          Return New ProvasAnoLectivo2015()

        Case 2016
          Return New ProvasAnoLectivo2016()

        Case 2017
          Return New ProvasAnoLectivo2017()

        ' Both years share one catalogue class.
        Case 2018, 2019
          Return New ProvasAnoLectivo2018()

        Case Is >= 2020
          If dl55 OrElse AnoLectivo > 2020 Then
            Return New ProvasAnoLectivo2020()
          End If
          Return New ProvasAnoLectivo2018()

        Case Else
          Return New ProvasAnoLectivoBase()
      End Select
    End Function

    #End Region
  End Class

  #Region "Provas Anuais Por Ano Lectivo"
  Friend Class ProvasAnoLectivoBase
    Implements IProvasAnoLectivo
    Protected dDisciplinasOficiais As Dictionary(Of NivelEnsino, Dictionary(Of Integer, DTODisciplinaProvaEquiv))

    Public Overridable ReadOnly Property AnoLectivo As Integer Implements IProvasAnoLectivo.AnoLectivo
      Get
        ' Base value 0; each year subclass overrides it with its own year.
        Return 0
      End Get
    End Property

    Public Sub New()
      dDisciplinasOficiais = New Dictionary(Of NivelEnsino, Dictionary(Of Integer, DTODisciplinaProvaEquiv))
    End Sub

    ''' <summary>
    ''' Reads the level through the Try extension, passing a newly created empty dictionary as the
    ''' fallback argument for a level the constructors never filled.
    ''' </summary>
    Function DaProvasOficiaisDoNivel(nivel As NivelEnsino) As Dictionary(Of Integer, DTODisciplinaProvaEquiv) Implements IProvasAnoLectivo.DaProvasOficiaisDoNivel
      Return dDisciplinasOficiais.Try(nivel, New Dictionary(Of Integer, DTODisciplinaProvaEquiv))
    End Function

    ''' <summary>
    ''' Returns the field itself rather than a copy, so changes made by the caller alter this
    ''' instance's catalogue for every later lookup.
    ''' </summary>
    Function GeraDicionarioProvasOficiais() As Dictionary(Of NivelEnsino, Dictionary(Of Integer, DTODisciplinaProvaEquiv)) Implements IProvasAnoLectivo.GeraDicionarioProvasOficiais
      Return dDisciplinasOficiais
    End Function
  End Class
  ''' <summary>
  ''' Catalogue for 2015, which fills the first and second cycles from scratch; later years build on
  ''' it through inheritance.
  ''' </summary>
  Friend Class ProvasAnoLectivo2015
    Inherits ProvasAnoLectivoBase

    Public Overrides ReadOnly Property AnoLectivo As Integer
      Get
        Return 2015
      End Get
    End Property

    ''' <summary>
    ''' MyBase.New must run first because it creates dDisciplinasOficiais, which the assignments
    ''' below write into.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      'DL 9/2014
      '1ºCiclo
      Dim Nivel As NivelEnsino = NivelEnsino.PriCiclo
      Dim Listagem As Dictionary(Of Integer, DTODisciplinaProvaEquiv)
      Listagem = New Dictionary(Of Integer, DTODisciplinaProvaEquiv)
      Listagem.Add(168, New DTODisciplinaProvaEquiv(ID:=168, Nivel:=Nivel, DisciplinaID:=41, DisciplinaNome:="Português", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(5, New DTODisciplinaProvaEquiv(ID:=5, Nivel:=Nivel, DisciplinaID:=42, DisciplinaNome:="Matemática", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(6, New DTODisciplinaProvaEquiv(ID:=6, Nivel:=Nivel, DisciplinaID:=22, DisciplinaNome:="Estudo do Meio", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(521, New DTODisciplinaProvaEquiv(ID:=521, Nivel:=Nivel, DisciplinaID:=23, DisciplinaNome:="Expressões Artísticas e Físico Motoras", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))

      ' Indexer assignment adds or replaces the level. The second-cycle block below creates a new
      ' Listagem, so the two levels never share one dictionary.
      dDisciplinasOficiais(Nivel) = Listagem

      '2ºCiclo
      Nivel = NivelEnsino.SegCiclo
      Listagem = New Dictionary(Of Integer, DTODisciplinaProvaEquiv)
      Listagem.Add(168, New DTODisciplinaProvaEquiv(ID:=168, Nivel:=Nivel, DisciplinaID:=61, DisciplinaNome:="Português", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(5, New DTODisciplinaProvaEquiv(ID:=5, Nivel:=Nivel, DisciplinaID:=62, DisciplinaNome:="Matemática", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(13, New DTODisciplinaProvaEquiv(ID:=13, Nivel:=Nivel, DisciplinaID:=6, DisciplinaNome:="Inglês", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(36, New DTODisciplinaProvaEquiv(ID:=36, Nivel:=Nivel, DisciplinaID:=5, DisciplinaNome:="História e Geografia de Portugal", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(31, New DTODisciplinaProvaEquiv(ID:=31, Nivel:=Nivel, DisciplinaID:=2, DisciplinaNome:="Ciências Naturais", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(33, New DTODisciplinaProvaEquiv(ID:=33, Nivel:=Nivel, DisciplinaID:=3, DisciplinaNome:="Educação Visual", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(34, New DTODisciplinaProvaEquiv(ID:=34, Nivel:=Nivel, DisciplinaID:=7, DisciplinaNome:="Educação Tecnológica", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))
      Listagem.Add(19, New DTODisciplinaProvaEquiv(ID:=19, Nivel:=Nivel, DisciplinaID:=12, DisciplinaNome:="Educação Musical", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))
      Listagem.Add(20, New DTODisciplinaProvaEquiv(ID:=20, Nivel:=Nivel, DisciplinaID:=28, DisciplinaNome:="Educação Física", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))

      dDisciplinasOficiais(Nivel) = Listagem

    End Sub
  End Class
  ''' <summary>
  ''' Inherits the 2015 catalogue but rebuilds both levels, adding Português Língua Não Materna A2
  ''' and B1 to each and Inglês to the first cycle.
  ''' </summary>
  Friend Class ProvasAnoLectivo2016
    Inherits ProvasAnoLectivo2015

    Public Overrides ReadOnly Property AnoLectivo As Integer
      Get
        Return 2016
      End Get
    End Property

    ''' <summary>
    ''' The 2015 constructor has already run through MyBase.New. The indexer assignments below
    ''' replace its two level dictionaries entirely instead of merging, so any 2015 entry must be
    ''' repeated here to survive.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      'DL 9/2014
      '1ºCiclo
      Dim Nivel As NivelEnsino = NivelEnsino.PriCiclo
      Dim Listagem As Dictionary(Of Integer, DTODisciplinaProvaEquiv)
      Listagem = New Dictionary(Of Integer, DTODisciplinaProvaEquiv)
      Listagem.Add(168, New DTODisciplinaProvaEquiv(ID:=168, Nivel:=Nivel, DisciplinaID:=41, DisciplinaNome:="Português", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(5, New DTODisciplinaProvaEquiv(ID:=5, Nivel:=Nivel, DisciplinaID:=42, DisciplinaNome:="Matemática", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      ' Both PLNM entries share prova ID 379, so the key combines it with the discipline:
      ' 379*1000+43 = 379043 here and 379044 for B1. This keeps the Add calls from throwing on a
      ' duplicate key.
      Listagem.Add(379043, New DTODisciplinaProvaEquiv(ID:=379, Nivel:=Nivel, DisciplinaID:=43, DisciplinaNome:="Português Língua Não Materna A2", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(379044, New DTODisciplinaProvaEquiv(ID:=379, Nivel:=Nivel, DisciplinaID:=44, DisciplinaNome:="Português Língua Não Materna B1", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(6, New DTODisciplinaProvaEquiv(ID:=6, Nivel:=Nivel, DisciplinaID:=22, DisciplinaNome:="Estudo do Meio", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      ' Same prova ID 13 as in the second cycle, but with this level's DisciplinaID 45 instead of
      ' 6.
      Listagem.Add(13, New DTODisciplinaProvaEquiv(ID:=13, Nivel:=Nivel, DisciplinaID:=45, DisciplinaNome:="Inglês", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(521, New DTODisciplinaProvaEquiv(ID:=521, Nivel:=Nivel, DisciplinaID:=23, DisciplinaNome:="Expressões Artísticas e Físico Motoras", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))

      dDisciplinasOficiais(Nivel) = Listagem

      '2ºCiclo
      Nivel = NivelEnsino.SegCiclo
      Listagem = New Dictionary(Of Integer, DTODisciplinaProvaEquiv)
      Listagem.Add(168, New DTODisciplinaProvaEquiv(ID:=168, Nivel:=Nivel, DisciplinaID:=61, DisciplinaNome:="Português", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(5, New DTODisciplinaProvaEquiv(ID:=5, Nivel:=Nivel, DisciplinaID:=62, DisciplinaNome:="Matemática", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(379063, New DTODisciplinaProvaEquiv(ID:=379, Nivel:=Nivel, DisciplinaID:=63, DisciplinaNome:="Português Língua Não Materna A2", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(379064, New DTODisciplinaProvaEquiv(ID:=379, Nivel:=Nivel, DisciplinaID:=64, DisciplinaNome:="Português Língua Não Materna B1", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(13, New DTODisciplinaProvaEquiv(ID:=13, Nivel:=Nivel, DisciplinaID:=6, DisciplinaNome:="Inglês", Classificativa:=True, Obrig:=True, IsExpArtistica:=False))
      Listagem.Add(36, New DTODisciplinaProvaEquiv(ID:=36, Nivel:=Nivel, DisciplinaID:=5, DisciplinaNome:="História e Geografia de Portugal", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(31, New DTODisciplinaProvaEquiv(ID:=31, Nivel:=Nivel, DisciplinaID:=2, DisciplinaNome:="Ciências Naturais", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(33, New DTODisciplinaProvaEquiv(ID:=33, Nivel:=Nivel, DisciplinaID:=3, DisciplinaNome:="Educação Visual", Classificativa:=True, Obrig:=False, IsExpArtistica:=False))
      Listagem.Add(34, New DTODisciplinaProvaEquiv(ID:=34, Nivel:=Nivel, DisciplinaID:=7, DisciplinaNome:="Educação Tecnológica", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))
      Listagem.Add(19, New DTODisciplinaProvaEquiv(ID:=19, Nivel:=Nivel, DisciplinaID:=12, DisciplinaNome:="Educação Musical", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))
      Listagem.Add(20, New DTODisciplinaProvaEquiv(ID:=20, Nivel:=Nivel, DisciplinaID:=28, DisciplinaNome:="Educação Física", Classificativa:=True, Obrig:=False, IsExpArtistica:=True))

      dDisciplinasOficiais(Nivel) = Listagem

    End Sub
  End Class
  ''' <summary>
  ''' Keeps the 2016 catalogue and only renames entry 521 of the first cycle; the second cycle is
  ''' inherited unchanged.
  ''' </summary>
  Friend Class ProvasAnoLectivo2017
    Inherits ProvasAnoLectivo2016

    Public Overrides ReadOnly Property AnoLectivo As Integer
      Get
        Return 2017
      End Get
    End Property

    Public Sub New()
      MyBase.New()

      'PORT. 013-A/2018
      '1ºCiclo
      Dim Nivel As NivelEnsino = NivelEnsino.PriCiclo
      Dim Listagem As Dictionary(Of Integer, DTODisciplinaProvaEquiv)
      ' Reads the dictionary the 2016 constructor stored, which MyBase.New always sets for
      ' PriCiclo, so the plain indexer finds it. Listagem is that same object, so the change below
      ' edits it in place and the closing assignment stores the same reference again.
      Listagem = Me.dDisciplinasOficiais(Nivel)
      ' The indexer set overwrites the existing 521 entry, whereas Add would throw because the key
      ' is already present.
      Listagem(521) = New DTODisciplinaProvaEquiv(ID:=521, Nivel:=Nivel, DisciplinaID:=23, DisciplinaNome:="Expressões Artísticas", Classificativa:=True, Obrig:=False, IsExpArtistica:=True)

      dDisciplinasOficiais(Nivel) = Listagem

    End Sub
  End Class

#End Region

End Namespace
