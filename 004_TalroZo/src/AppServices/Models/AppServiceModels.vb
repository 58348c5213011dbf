' Simple data models for absences, absence types, detailed absence rows, attached files and
' integer/text pairs. Falta decides whether an absence record should be deleted: a type of 0
' forces deletion. It also counts itself as selected when it has an id or is the type-99 record
' that GetFaltaPresenca builds. FaltaAlunoDetalhe is filled from three different DTO shapes, and
' each FromDTO overload passes its values to one constructor. AnexoSumario extends Ficheiro with
' links to a summary.
Imports MilaLia.Core.Extensions

Namespace AppServices.Models

    Public Class Falta
        Public Property Id As Integer
        Public Property IdTipoFalta As Integer
        Public Property IsEnabled As Boolean = True
        Public Property DisabledMessage As String
        Public Property IsSelected As Boolean = False
        ''' <summary>
        ''' The getter latches its result. Reading it while IdTipoFalta is 0 stores True in the
        ''' backing field, so a later change of type still returns True unless the setter is called.
        ''' For example, New Falta(5, 0) reports True even though False was passed.
        ''' </summary>
        Public Property ParaApagar As Boolean
            Get
                If Me.IdTipoFalta = 0 Then ' se o tipo é vazio, significa que o registo tem de ser apagado
                    _paraApagar = True
                End If
                Return _paraApagar
            End Get
            Set(value As Boolean)
                _paraApagar = value
            End Set
        End Property

        Public Sub New()
            Me._paraApagar = False
        End Sub

        Public Sub New(id As Integer, idTipo As Integer)
            ' The shorter overloads default to not deleted, enabled and an empty disabled message.
            Me.New(id, idTipo, False, True, "")
        End Sub

        Public Sub New(id As Integer, idTipo As Integer, paraApagar As Boolean)
            Me.New(id, idTipo, paraApagar, True, "")
        End Sub

        Public Sub New(id As Integer, idTipo As Integer, paraApagar As Boolean, isEnabled As Boolean, disabledMsg As String)
            ' Calling the parameterless constructor first resets _paraApagar, which is then
            ' overwritten by the argument.
            Me.New()
            Me.Id = id
            Me.IdTipoFalta = idTipo
            Me._paraApagar = paraApagar
            Me.IsEnabled = isEnabled
            Me.DisabledMessage = disabledMsg
            ' New Falta(0, 5) is left unselected, while New Falta(0, 99) and New Falta(7, 5) are
            ' both selected.
            Me.IsSelected = id > 0 OrElse idTipo = 99
        End Sub

        Public Shared Function GetFaltaPresenca(idFalta As Integer) As Falta
            ' This goes through the two-argument constructor, so the result is enabled, not
            ' flagged for deletion and selected whatever idFalta is, including 0.
            Return New Falta(idFalta, 99)
        End Function

        ''' <summary>
        ''' Written only by the constructors, the setter, and the getter when the type is 0.
        ''' </summary>
        Private _paraApagar As Boolean
    End Class

    Public Class TipoFalta
        Public Property Tipo As Integer
        Public Property Descricao As String
        Public Property Sigla As String
        Public Property Ordem As Integer
        Public Property IsEnable As Boolean

        ''' <summary>
        ''' These overloads default Ordem to 0 and IsEnable to True.
        ''' </summary>
        Public Sub New(tipo As Integer, descr As String, sigla As String)
            Me.New(tipo, descr, sigla, 0, True)
        End Sub

        Public Sub New(tipo As Integer, descr As String, sigla As String, ordem As Integer)
            Me.New(tipo, descr, sigla, ordem, True)
        End Sub

        Public Sub New(tipo As Integer, descr As String, sigla As String, isEnable As Boolean)
            Me.New(tipo, descr, sigla, 0, isEnable)
        End Sub

        Public Sub New(tipo As Integer, descr As String, sigla As String, ordem As Integer, isEnable As Boolean)
            Me.Tipo = tipo
            Me.Descricao = descr
            Me.Sigla = sigla
            Me.Ordem = ordem
            Me.IsEnable = isEnable
        End Sub
    End Class

    Public Class FaltaMotivo
        Public Property Id As Integer
        Public Property Motivo As String
        Public Property Ativo As Boolean

    End Class

    Public Class FaltaAlunoDetalhe
        Public Property Id As Integer
        Public Property IdMatricula As Integer

        Public Property IdTipo As Integer
        Public Property Data As String
        Public Property Tipo As String
        Public Property Sigla As String

        'para gestão das faltas no galmeLioProfissional
        Public Property IdLinhaMatricula As Integer
        Public Property IdModulo As Integer
        Public Property CodModulo As String
        Public Property DescricaoModulo As String
        Public Property Tempo As String

        Public Sub New()
        End Sub

        Public Sub New(id As Integer, data As Date, tempo As String, idLinhaMatricula As Integer, idMatricula As Integer, idTipo As Integer, tipo As String, sigla As String,
                       idModulo As Integer, codModulo As String, descrModulo As String)
            Me.Id = id
            ' Data is kept as text formatted by the To_ddmmyyyy_ZeroPadded extension, not as a
            ' Date.
            Me.Data = data.To_ddmmyyyy_ZeroPadded
            Me.Tempo = tempo
            Me.IdLinhaMatricula = idLinhaMatricula
            Me.IdMatricula = idMatricula
            Me.IdTipo = idTipo
            Me.Tipo = tipo
            Me.Sigla = sigla
            Me.IdModulo = idModulo
            Me.CodModulo = codModulo
            Me.DescricaoModulo = descrModulo
        End Sub

        Public Shared Function FromDTO(s As TalroZo.DALDTOs.DTOFaltasAluno) As FaltaAlunoDetalhe
            ' Tempo joins the start and end hours, so "08:30" and "09:20" give "08:30 - 09:20".
            ' The module code and description stay empty, and IdModulo takes the vocational module
            ' matrix key.
            Dim tempo As String = s.HoraInicio & " - " & s.HoraTermo
            Return New FaltaAlunoDetalhe(s.PK_MatriculaFalta, s.DataFalta, tempo,
                                         s.PK_LinhaMatricula, s.FK_Matricula, s.FK_TipoFalta, s.TipoFalta, s.SiglaFalta,
                                         s.FK_MatrizModuloVocacional, "", "")
        End Function

        Public Shared Function FromDTO(s As BriteRix.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado) As FaltaAlunoDetalhe
            Dim tempo As String = s.Tempo_Lectivo
            ' This source has no line-of-enrolment key, so IdLinhaMatricula is 0. The absence line
            ' key becomes Id, and the module fields are filled from the DTO.
            Return New FaltaAlunoDetalhe(s.PK_LinhaMatriculaFalta, s.Data_Falta, tempo,
                                0, s.PK_Matricula, s.FK_TipoFalta, s.DescricaoFalta, s.Abreviatura_Falta,
                                s.PK_Modulo, s.Codigo_Modulo, s.Descricao_Modulo)
        End Function

        Public Shared Function FromDTO(s As RecorrenteService.DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado) As FaltaAlunoDetalhe
            Dim tempo As String = s.Tempo_Lectivo
            ' The constructor needs a Date, so today's date is passed. Data is then overwritten
            ' with Data_Falta exactly as the DTO gives it, skipping the zero-padded formatting.
            ' Enrolment, module and type description stay 0 or empty.
            Dim m As FaltaAlunoDetalhe = New FaltaAlunoDetalhe(s.PK_LinhaMatriculaFalta, Now.Date, tempo,
                                                                0, 0, s.FK_TipoFalta, "", s.Abreviatura_Falta,
                                                                0, "", "")

            m.Data = s.Data_Falta
            Return m
        End Function

    End Class

    Public Class Ficheiro
        Public Property Id As Integer
        Public Property Nome As String
        Public Property Descricao As String
        Public Property Modalidade As ModalidadeDeEnsino

        Public Sub New()
        End Sub
        Public Sub New(id As Integer, nome As String, descricao As String, modalidade As ModalidadeDeEnsino)
            Me.Id = id
            Me.Nome = nome
            Me.Descricao = descricao
            Me.Modalidade = modalidade
        End Sub
    End Class

    ''' <summary>
    ''' Adds the owning summary id and an IDAulasConjuntas string to the base file fields.
    ''' </summary>
    Public Class AnexoSumario
        Inherits Ficheiro
        Public Property IdSumario As Integer

        Public Sub New()

        End Sub

        Public Property IDAulasConjuntas As String
    End Class
    ''' <summary>
    ''' Unlike Ficheiro, this carries the file content as a byte array and has no teaching modality.
    ''' </summary>
    Public Class FileInfo
        Public Property Id As Integer
        Public Property Nome As String
        Public Property Descricao As String
        Public Property Conteudo As Byte()

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' There is no parameterless constructor, so a key and a value must be supplied when it is
    ''' created.
    ''' </summary>
    Public Class KeyValueItem
        Public Sub New(key As Integer, value As String)
            Me.Key = key
            Me.Value = value
        End Sub
        Public Property Key As Integer
        Public Property Value As String
    End Class

End Namespace
