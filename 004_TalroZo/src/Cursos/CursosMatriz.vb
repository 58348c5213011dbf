' Defines eleven course classes that each derive from Curso and fill inherited fields in their
' constructor: a numeric ID, a display name, a teaching level, in most cases a training area, and
' an ordered list of disciplines. Every discipline entry is built by the inherited
' ConstroiDisciplina from a discipline number, a three-element Double array and a Componente
' value, and is then appended to Disciplinas. Each class also exposes a Shared Instance, created
' with its own public constructor when the type is first initialized. The classes share no state,
' and similar blocks are repeated literally, so a change to one course never reaches another.
Namespace Cursos
  ''' <summary>
  ''' Course 546. It is the only course here that files discipline 686 under
  ''' TecnicaTecnologicaPratica; the seven other courses that use 686 put it under Cientifica. It is
  ''' also one of two courses, with 552, where discipline 227 gets {0, 0, 4} rather than {0, 0, 6}.
  ''' </summary>
  Public Class CursoTecnicoRefinacaoIndustriasExtractivas
    Inherits Curso

    ''' <summary>
    ''' Created once, when the class is first initialized. Because New is public, other code can
    ''' still build separate objects, and each one runs the constructor again and fills its own
    ''' Disciplinas list.
    ''' </summary>
    Public Shared Instance As New CursoTecnicoRefinacaoIndustriasExtractivas()

    ''' <summary>
    ''' Runs after the Curso constructor. Disciplinas must already exist by then, or the first Add
    ''' below fails.
    ''' </summary>
    Public Sub New()
      ' ID is the only value set here that differs across every class in this file; two courses
      ' share a Nome.
      ID = 546

      Nome = "Curso: Técnico de Refinação"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Indústrias Extractivas"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      ' With the entry above, these five sociocultural calls use the same numbers and arrays in
      ' all eleven courses. Each course builds its own copy, so editing this block changes only
      ' course 546.
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      ' The group an entry belongs to comes from its Componente argument. The comment headings
      ' only mirror that argument, so moving a line between headings without changing the argument
      ' leaves its group unchanged.
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      ' Array positions matter. 640 always carries {0, 0, 2}, so only its third slot is nonzero,
      ' and reordering elements changes what ConstroiDisciplina receives in each slot.
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(750, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
      ' 686 appears here under TecnicaTecnologicaPratica. In courses 549 and 551 to 556 the same
      ' number and array {2, 0, 0} are passed with Componente.Cientifica, so the component is
      ' chosen per course, not per discipline.
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(426, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(824, New Double() {0, 4, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(825, New Double() {3, 3, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(826, New Double() {0, 2, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(827, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(828, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(829, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(830, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(831, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(814, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(815, New Double() {0, 0, 2}, Componente.TecnicaTecnologicaPratica))
      ' Discipline 227 is the last Add in every course in this file, so it always ends the
      ' Disciplinas list.
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 547 is one of three courses with AreaFormacao "Informática", together with 548 and 550.
  ''' </summary>
  Public Class CursoTecnicoInformaticaGestaoInformatica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoInformaticaGestaoInformatica()

    Public Sub New()
      ID = 547

      Nome = "Curso: Técnico de Informática de Gestão"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Informática"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      ' 832 is used only in this course. Its scientific block has three entries, where the
      ' Mecânica and Química courses have five.
      Disciplinas.Add(ConstroiDisciplina(832, New Double() {3, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(196, New Double() {0, 0, 3}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(454, New Double() {6, 4, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(833, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(834, New Double() {4, 3, 0}, Componente.TecnicaTecnologicaPratica))
      ' 823 also appears in 548 with {3, 3, 3} and in 550 with {3, 3, 4}. Changing it here affects
      ' only course 547.
      Disciplinas.Add(ConstroiDisciplina(823, New Double() {4, 4, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(770, New Double() {0, 3, 6}, Componente.TecnicaTecnologicaPratica))
      ' As in most courses, 227 closes the list with a value only in the third slot.
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 548. Its scientific block has four entries and lacks 686 and 640, which most other
  ''' courses include.
  ''' </summary>
  Public Class CursoTecnicoGestaoSistemasInformaticosInformatica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoGestaoSistemasInformaticosInformatica()

    Public Sub New()
      ID = 548

      Nome = "Curso: Técnico de Gestão de Sistemas Informáticos"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Informática"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      ' 639 is used only here, and its array has the same nonzero value in all three slots.
      Disciplinas.Add(ConstroiDisciplina(639, New Double() {2, 2, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(454, New Double() {6, 6, 6}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(835, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(822, New Double() {3, 4, 0}, Componente.TecnicaTecnologicaPratica))
      ' Third of three courses using 823, each with its own array.
      Disciplinas.Add(ConstroiDisciplina(823, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 549 has the same Nome text as course 552. Only ID and the technical block differ, so
  ''' code that tells courses apart must use ID.
  ''' </summary>
  Public Class CursoTecnicoManutencaoIndustrialMecanica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoManutencaoIndustrialMecanica()

    Public Sub New()
      ID = 549

      ' Identical string to course 552's Nome.
      Nome = "Curso: Técnico de Manutenção Industrial"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Mecânica"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      ' The scientific block from 5 through 640 is repeated unchanged in courses 551 to 556.
      ' Updating one copy does not update the others.
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      ' Here 686 is Cientifica, unlike course 546.
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(836, New Double() {3, 6, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(837, New Double() {2, 4, 0}, Componente.TecnicaTecnologicaPratica))
      ' 523 gets {4, 4, 4} here but {4, 4, 3} in course 554.
      Disciplinas.Add(ConstroiDisciplina(523, New Double() {4, 4, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(838, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(839, New Double() {0, 4, 3}, Componente.TecnicaTecnologicaPratica))
      ' 840 carries {0, 0, 4} in every course that uses it: 549, 553, 554 and 555.
      Disciplinas.Add(ConstroiDisciplina(840, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 550, the third Informática course. Its scientific block swaps 431 and 190 for 841 and
  ''' 842.
  ''' </summary>
  Public Class CursoTecnicoInformaticaSistemasMultimedia
    Inherits Curso

    Public Shared Instance As New CursoTecnicoInformaticaSistemasMultimedia()

    Public Sub New()
      ID = 550

      Nome = "Curso: Técnico de Informática/Sistemas Multimédia"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Informática"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      ' 841 and 842 are used only in this course.
      Disciplinas.Add(ConstroiDisciplina(841, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(842, New Double() {0, 0, 4}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(454, New Double() {6, 4, 4}, Componente.TecnicaTecnologicaPratica))
      ' 680 is used only here, and one of its arrays has a value in all three slots.
      Disciplinas.Add(ConstroiDisciplina(680, New Double() {4, 5, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(843, New Double() {0, 3, 2}, Componente.TecnicaTecnologicaPratica))
      ' 823 again, with its third per-course array.
      Disciplinas.Add(ConstroiDisciplina(823, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 551 shares its technical discipline numbers 792, 837, 524, 844 and 845 with course 552,
  ''' but every one of them has a different array.
  ''' </summary>
  Public Class CursoTecnicoFrioClimatizacaoMecanica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoFrioClimatizacaoMecanica()

    Public Sub New()
      ID = 551

      ' Unlike course 552, this course's Nome is unique.
      Nome = "Curso: Técnico de Frio e Climatização"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Mecânica"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(792, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(837, New Double() {3, 3, 0}, Componente.TecnicaTecnologicaPratica))
      ' 524 gets {3, 4, 3} here and {3, 3, 4} in 552. Only slots two and three are swapped, so
      ' summing the array gives the same total, 10, for both courses.
      Disciplinas.Add(ConstroiDisciplina(524, New Double() {3, 4, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(844, New Double() {0, 0, 5}, Componente.TecnicaTecnologicaPratica))
      ' 845 gets {4, 4, 4} here and {0, 0, 3} in 552.
      Disciplinas.Add(ConstroiDisciplina(845, New Double() {4, 4, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 552, distinct from course 549 only through its ID and its technical block, since the
  ''' Nome is identical. It adds 750, which otherwise appears only in course 546.
  ''' </summary>
  Public Class CursoTecnicoManutencaoIndustrialMecanicaInstitutoNacionalPetroleos
    Inherits Curso

    Public Shared Instance As New CursoTecnicoManutencaoIndustrialMecanicaInstitutoNacionalPetroleos()

    Public Sub New()
      ID = 552

      ' Same text as course 549's Nome.
      Nome = "Curso: Técnico de Manutenção Industrial"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Mecânica"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(792, New Double() {3, 0, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(750, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
      ' 837 has a value in all three slots here, unlike every other course that uses it.
      Disciplinas.Add(ConstroiDisciplina(837, New Double() {4, 4, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(524, New Double() {3, 3, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(844, New Double() {0, 4, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(845, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
      ' 227 gets {0, 0, 4}, matching course 546 and no other course.
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 553. Its technical block is nearly identical to course 555's.
  ''' </summary>
  Public Class CursoTecnicoMaquinasMotoresMecanica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoMaquinasMotoresMecanica()

    Public Sub New()

      ' ID is set after a blank line here, while the other constructors set it first. The values
      ' assigned are the same kind in every class.
      ID = 553
      Nome = "Curso: Técnico de Máquinas e Motores"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Mecânica"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(837, New Double() {2, 4, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(799, New Double() {3, 3, 0}, Componente.TecnicaTecnologicaPratica))
      ' 846 and 847 are also used by course 555. 846 gets the same array there; 847 does not.
      Disciplinas.Add(ConstroiDisciplina(846, New Double() {3, 4, 5}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(847, New Double() {4, 4, 5}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(840, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 554 uses 837, 799, 840 and 523 like other Mecânica courses, but with its own arrays and
  ''' order.
  ''' </summary>
  Public Class CursoTecnicoMetalomecanicaMecanica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoMetalomecanicaMecanica()

    Public Sub New()
      ID = 554

      Nome = "Curso: Técnico de Metalomecânica"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Mecânica"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(837, New Double() {4, 4, 0}, Componente.TecnicaTecnologicaPratica))
      ' 799 gets {4, 4, 5} here and {3, 3, 0} in 553.
      Disciplinas.Add(ConstroiDisciplina(799, New Double() {4, 4, 5}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(848, New Double() {0, 3, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(840, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
      ' Entries are stored in call order, so 523 comes after 840 in this course but before 838 and
      ' 839 in course 549.
      Disciplinas.Add(ConstroiDisciplina(523, New Double() {4, 4, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 555. Its technical block matches course 553 except for the arrays of 799 and 847.
  ''' </summary>
  Public Class CursoTecnicoAmbienteControloQualidadeQuimica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoAmbienteControloQualidadeQuimica()

    Public Sub New()
      ID = 555

      ' The only Nome in this file with a parenthesised suffix.
      Nome = "Curso: Técnico de Ambiente e Controlo da Qualidade (Química)"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(837, New Double() {2, 4, 0}, Componente.TecnicaTecnologicaPratica))
      ' 799 gets {3, 4, 0} here and {3, 3, 0} in 553.
      Disciplinas.Add(ConstroiDisciplina(799, New Double() {3, 4, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(846, New Double() {3, 4, 5}, Componente.TecnicaTecnologicaPratica))
      ' 847 gets {4, 4, 6} here and {4, 4, 5} in 553.
      Disciplinas.Add(ConstroiDisciplina(847, New Double() {4, 4, 6}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(840, New Double() {0, 0, 4}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

  ''' <summary>
  ''' Course 556, the only course here with AreaFormacao "Química". Its technical entries apart from
  ''' 227 appear in no other course.
  ''' </summary>
  Public Class CursoTecnicoQuimicaIndustrialQuimica
    Inherits Curso

    Public Shared Instance As New CursoTecnicoQuimicaIndustrialQuimica()

    Public Sub New()
      ID = 556

      Nome = "Curso: Técnico de Quimica Industrial"
      Nivel = NivelEnsinoAN.SegundoCicloEnsinoSecundario
      AreaFormacao = "Química"

      ' Sociocultural
      Disciplinas.Add(ConstroiDisciplina(168, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(13, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(14, New Double() {3, 3, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(729, New Double() {2, 2, 0}, Componente.Sociocultural))
      Disciplinas.Add(ConstroiDisciplina(20, New Double() {2, 2, 0}, Componente.Sociocultural))

      ' Científica
      Disciplinas.Add(ConstroiDisciplina(5, New Double() {5, 4, 5}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(431, New Double() {3, 3, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(190, New Double() {0, 0, 4}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(686, New Double() {2, 0, 0}, Componente.Cientifica))
      Disciplinas.Add(ConstroiDisciplina(640, New Double() {0, 0, 2}, Componente.Cientifica))

      ' Técnica/Tecnológica/Prática
      Disciplinas.Add(ConstroiDisciplina(849, New Double() {6, 6, 6}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(850, New Double() {3, 3, 3}, Componente.TecnicaTecnologicaPratica))
      ' 853 follows 850 directly in the list. Order here is only call order and does not depend on
      ' the numbers.
      Disciplinas.Add(ConstroiDisciplina(853, New Double() {3, 4, 0}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(854, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
      Disciplinas.Add(ConstroiDisciplina(855, New Double() {0, 0, 3}, Componente.TecnicaTecnologicaPratica))
      ' Like every course here, the list ends with 227.
      Disciplinas.Add(ConstroiDisciplina(227, New Double() {0, 0, 6}, Componente.TecnicaTecnologicaPratica))
    End Sub

  End Class

End Namespace
