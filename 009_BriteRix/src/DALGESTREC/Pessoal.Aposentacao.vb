' Exposes nullable database columns of a Pessoal record as plain DateTime, Integer, Boolean and
' String properties, all read and written through the SubSonic ActiveRecord column store via
' GetColumnValue and SetColumnValue. Each non-string value property hides a null column behind a
' fixed default: 1 January 1900 for dates, 0 for integers and False for booleans. Most of them
' have a companion HasValue property that reports whether the column is null and can clear it or
' fill it. The value properties carry XmlAttribute and the HasValue ones XmlIgnore, so XML
' serialization sees only the defaulted values. Callers that must tell null from the default read
' HasValue before the value.
Imports SubSonic
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Namespace DALGESTREC
Partial Public Class Pessoal
    Inherits ActiveRecord(Of Pessoal)
    
        
    ''' <summary>
    ''' Reports whether the Exoneracao column holds a date. The date properties of this class would
    ''' otherwise mask a null with 1 January 1900, so this flag is the only way to tell a missing
    ''' date from a stored one.
    ''' </summary>
    <XmlIgnore()>
    Public Property ExoneracaoHasValue() As Boolean
        Get
            ' A Nullable(Of DateTime) compared with Is Nothing is true exactly when it has no
            ' value, so this test reads the raw column state rather than any defaulted value.
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.Exoneracao) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Clearing takes priority. A False write always nulls the column, whatever it held
            ' before.
            If Not value Then
                ' Writing Nothing stores a database null, so later reads through a defaulted
                ' getter fall back to the sentinel date.
                SetColumnValue(Columns.Exoneracao, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of DateTime))(Columns.Exoneracao) Is Nothing Then
                ' Reached only when value is True and the column is null. The 1900 sentinel gives
                ' the column a value without supplying a meaningful date. If the column already
                ' held 2010-03-15, neither branch runs and that date is kept.
                SetColumnValue(Columns.Exoneracao, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' String columns get neither a HasValue companion nor a default. The getter returns whatever
    ''' GetColumnValue(Of String) yields, and the setter stores the given string without trimming or
    ''' validation.
    ''' </summary>
    <XmlAttribute("AposentacaoDR")> _
    Public Property AposentacaoDR() As String
        Get
            Return GetColumnValue(Of String)(Columns.AposentacaoDR)
        End Get
        Set(ByVal value As String)
            
            SetColumnValue(Columns.AposentacaoDR, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Shows the getter pattern used by each DateTime property here. A null column reads as 1
    ''' January 1900 instead of failing, so callers always receive a DateTime. A stored 1900-01-01
    ''' and a null column read the same; AposentacaoDataHasValue separates them.
    ''' </summary>
    <XmlAttribute("AposentacaoData")> _
    Public Property AposentacaoData() As DateTime
        Get
            ' Parte alterada devido ao tratamento da data
            Dim val As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.AposentacaoData)
            ' HasValue is tested first because converting an empty Nullable to DateTime would
            ' fail. The sentinel branch handles that case before any conversion happens.
            If Not val.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                ' val is a Nullable(Of DateTime) returned as a DateTime. The implicit conversion
                ' cannot fail here because this branch runs only when val has a value.
                Return val
            End If            
        End Get
        Set(ByVal value As DateTime)
            
            ' The setter always writes a concrete date, so after any assignment
            ' AposentacaoDataHasValue reads True. The column can be returned to null only through
            ' the HasValue property.
            SetColumnValue(Columns.AposentacaoData, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' XmlIgnore keeps this flag out of serialized XML, so a null AposentacaoData is written as the
    ''' 1900 sentinel. When XmlSerializer reads that attribute back through the setter, the sentinel
    ''' is stored as an actual value.
    ''' </summary>
    <XmlIgnore()>
    Public Property AposentacaoDataHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.AposentacaoData) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.AposentacaoData, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of DateTime))(Columns.AposentacaoData) Is Nothing Then
                ' For example, with AposentacaoData null, setting this to True stores 1900-01-01.
                ' AposentacaoData then returns that date and this property reads True. Setting it
                ' to False afterwards nulls the column again.
                SetColumnValue(Columns.AposentacaoData, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
  
    
    
    
    ''' <summary>
    ''' Applies the same null-to-1900 mapping as AposentacaoData, but to the LimiteIdade column.
    ''' </summary>
    <XmlAttribute("LimiteIdade")> _
    Public Property LimiteIdade() As DateTime
        Get
            ' Parte alterada devido ao tratamento da data
            Dim val As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.LimiteIdade)
            If Not val.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                Return val
            End If
        End Get
        Set(ByVal value As DateTime)
            
            SetColumnValue(Columns.LimiteIdade, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Check this before trusting LimiteIdade, since a missing limit and an explicit 1900-01-01
    ''' both read back as that date.
    ''' </summary>
    <XmlIgnore()>
    Public Property LimiteIdadeHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.LimiteIdade) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.LimiteIdade, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of DateTime))(Columns.LimiteIdade) Is Nothing Then
                ' Only a null LimiteIdade column is filled here. An existing date is never
                ' overwritten by setting this flag to True.
                SetColumnValue(Columns.LimiteIdade, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Falecimento follows the same masking, so a null column reads as 1900-01-01.
    ''' </summary>
    <XmlAttribute("Falecimento")> _
    Public Property Falecimento() As DateTime
        Get
            ' Parte alterada devido ao tratamento da data
            Dim val As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Falecimento)
            If Not val.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                Return val
            End If            
        End Get
        Set(ByVal value As DateTime)
            
            ' Stores the value unchecked. No range check and no ordering against the other dates
            ' of the record is enforced here.
            SetColumnValue(Columns.Falecimento, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Code that must know whether a Falecimento date was recorded should test this flag rather
    ''' than compare Falecimento with 1900-01-01.
    ''' </summary>
    <XmlIgnore()>
    Public Property FalecimentoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.Falecimento) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Falecimento, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of DateTime))(Columns.Falecimento) Is Nothing Then
                SetColumnValue(Columns.Falecimento, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Plain string passthrough for SegurancaSocial. Nothing here limits its length or format
    ''' before it reaches the column.
    ''' </summary>
    <XmlAttribute("SegurancaSocial")> _
    Public Property SegurancaSocial() As String
        Get
            Return GetColumnValue(Of String)(Columns.SegurancaSocial)
        End Get
        Set(ByVal value As String)
            
            SetColumnValue(Columns.SegurancaSocial, value)
        End Set
    End Property
      
    ''' <summary>
    ''' TipoContrato is held as free text rather than as an integer code, so any string the caller
    ''' assigns is stored.
    ''' </summary>
    <XmlAttribute("TipoContrato")> _
    Public Property TipoContrato() As String
        Get
            Return GetColumnValue(Of String)(Columns.TipoContrato)
        End Get
        Set(ByVal value As String)
            
            SetColumnValue(Columns.TipoContrato, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Shows the getter pattern used by each Integer property here. A null column reads as 0, so 0
    ''' could mean either "not set" or a stored zero; IDGrauAcademicoHasValue resolves which.
    ''' </summary>
    <XmlAttribute("IDGrauAcademico")> _
    Public Property IDGrauAcademico() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDGrauAcademico)
            If Not val.HasValue Then
                Return 0
            Else
                ' Uses the same guarded Nullable-to-Integer conversion as the date getters. It
                ' cannot fail, because the empty case has already returned 0.
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.IDGrauAcademico, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Setting True on a null column stores 0, not any other identifier. A meaningful
    ''' IDGrauAcademico has to be supplied through the value setter.
    ''' </summary>
    <XmlIgnore()>
    Public Property IDGrauAcademicoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.IDGrauAcademico) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.IDGrauAcademico, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.IDGrauAcademico) Is Nothing Then
                ' For example, with the column null this writes 0, after which IDGrauAcademico
                ' reads 0 and the flag reads True. With the column at 7, nothing changes and 7
                ' remains.
                SetColumnValue(Columns.IDGrauAcademico, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Vinculo uses the integer pattern, so a null column reads as 0.
    ''' </summary>
    <XmlAttribute("Vinculo")> _
    Public Property Vinculo() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Vinculo, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' False nulls Vinculo. True fills a null column with 0 and keeps any existing number.
    ''' </summary>
    <XmlIgnore()>
    Public Property VinculoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Vinculo, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Vinculo) Is Nothing Then
                SetColumnValue(Columns.Vinculo, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Shows the Boolean getter pattern. A null Deleted column reads as False, the same as an
    ''' explicit False, so only DeletedHasValue tells an unset flag from a cleared one.
    ''' </summary>
    <XmlAttribute("Deleted")> _
    Public Property Deleted() As Boolean
        Get
            Dim val As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted)
            If Not val.HasValue Then
                Return False
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Boolean)
            
            SetColumnValue(Columns.Deleted, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Because Deleted reads False for null, a filter on Deleted alone treats never-set records as
    ''' not deleted.
    ''' </summary>
    <XmlIgnore()>
    Public Property DeletedHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Deleted, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Boolean))(Columns.Deleted) Is Nothing Then
                ' Setting DeletedHasValue to True on a null column writes False, so the record
                ' reads as not deleted. An existing True is kept.
                SetColumnValue(Columns.Deleted, False)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' DataEntradaEscola uses the same 1900-01-01 sentinel for a null column as the other dates.
    ''' </summary>
    <XmlAttribute("DataEntradaEscola")> _
    Public Property DataEntradaEscola() As DateTime
        Get
            ' Parte alterada devido ao tratamento da data
            Dim val As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntradaEscola)
            If Not val.HasValue Then
                Return New DateTime(1900, 1, 1)
            Else
                Return val
            End If            
        End Get
        Set(ByVal value As DateTime)
            
            SetColumnValue(Columns.DataEntradaEscola, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Clearing DataEntradaEscola is possible only through this flag, because the value setter
    ''' always writes a date.
    ''' </summary>
    <XmlIgnore()>
    Public Property DataEntradaEscolaHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntradaEscola) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.DataEntradaEscola, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEntradaEscola) Is Nothing Then
                SetColumnValue(Columns.DataEntradaEscola, New DateTime(1900, 1, 1))
            End If
        End Set
    End Property
	
    
    
    ''' <summary>
    ''' Nacionalidade is stored as an integer, and a null column reads as 0.
    ''' </summary>
    <XmlAttribute("Nacionalidade")> _
    Public Property Nacionalidade() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Nacionalidade, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Lets callers distinguish an unset Nacionalidade from a stored 0 before presenting the value.
    ''' </summary>
    <XmlIgnore()>
    Public Property NacionalidadeHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Nacionalidade, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Nacionalidade) Is Nothing Then
                SetColumnValue(Columns.Nacionalidade, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Distrito, Concelho and Freguesia are independent columns. No check ties them together here,
    ''' and each setter writes only its own column.
    ''' </summary>
    <XmlAttribute("Distrito")> _
    Public Property Distrito() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Distrito, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Filling a null Distrito with 0 through this flag does not touch Concelho or Freguesia.
    ''' </summary>
    <XmlIgnore()>
    Public Property DistritoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Distrito, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Distrito) Is Nothing Then
                SetColumnValue(Columns.Distrito, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Concelho uses the integer pattern, so a null column reads as 0.
    ''' </summary>
    <XmlAttribute("Concelho")> _
    Public Property Concelho() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Concelho, value)
        End Set
    End Property
  
        
    <XmlIgnore()>
    Public Property ConcelhoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Concelho, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Concelho) Is Nothing Then
                SetColumnValue(Columns.Concelho, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Freguesia uses the integer pattern, so a null column reads as 0.
    ''' </summary>
    <XmlAttribute("Freguesia")> _
    Public Property Freguesia() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Freguesia, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Setting False nulls Freguesia only. The other location columns keep their values.
    ''' </summary>
    <XmlIgnore()>
    Public Property FreguesiaHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Freguesia, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Freguesia) Is Nothing Then
                SetColumnValue(Columns.Freguesia, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Provimento is an integer column, and null is masked as 0.
    ''' </summary>
    <XmlAttribute("Provimento")> _
    Public Property Provimento() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Provimento)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Provimento, value)
        End Set
    End Property
  
        
    <XmlIgnore()>
    Public Property ProvimentoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Provimento) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Provimento, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Provimento) Is Nothing Then
                SetColumnValue(Columns.Provimento, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Escola is an integer column with 0 returned for null. For example, Escola = 5 followed by
    ''' EscolaHasValue = True leaves 5 in place.
    ''' </summary>
    <XmlAttribute("Escola")> _
    Public Property Escola() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Escola)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Escola, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Setting this to False clears Escola, and Escola then reads 0 again.
    ''' </summary>
    <XmlIgnore()>
    Public Property EscolaHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Escola) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Escola, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Escola) Is Nothing Then
                SetColumnValue(Columns.Escola, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Situacao and DescricaoSituacao are separate columns. Assigning one does not update the
    ''' other.
    ''' </summary>
    <XmlAttribute("Situacao")> _
    Public Property Situacao() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.Situacao, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Clearing Situacao through this flag leaves DescricaoSituacao unchanged.
    ''' </summary>
    <XmlIgnore()>
    Public Property SituacaoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.Situacao, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.Situacao) Is Nothing Then
                SetColumnValue(Columns.Situacao, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' DescricaoSituacao is returned exactly as stored, with no fallback text when the column is
    ''' empty.
    ''' </summary>
    <XmlAttribute("DescricaoSituacao")> _
    Public Property DescricaoSituacao() As String
        Get
            Return GetColumnValue(Of String)(Columns.DescricaoSituacao)
        End Get
        Set(ByVal value As String)
            
            SetColumnValue(Columns.DescricaoSituacao, value)
        End Set
    End Property
      
    ''' <summary>
    ''' SubstituicaoTemporaria uses the Boolean pattern, so a null column reads as False.
    ''' </summary>
    <XmlAttribute("SubstituicaoTemporaria")> _
    Public Property SubstituicaoTemporaria() As Boolean
        Get
            Dim val As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria)
            If Not val.HasValue Then
                Return False
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Boolean)
            
            SetColumnValue(Columns.SubstituicaoTemporaria, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' True on a null SubstituicaoTemporaria stores False, which changes the column from null to an
    ''' explicit "no".
    ''' </summary>
    <XmlIgnore()>
    Public Property SubstituicaoTemporariaHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.SubstituicaoTemporaria, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Boolean))(Columns.SubstituicaoTemporaria) Is Nothing Then
                SetColumnValue(Columns.SubstituicaoTemporaria, False)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Acumulacao is held as a string passthrough, not as a Boolean flag.
    ''' </summary>
    <XmlAttribute("Acumulacao")> _
    Public Property Acumulacao() As String
        Get
            Return GetColumnValue(Of String)(Columns.Acumulacao)
        End Get
        Set(ByVal value As String)
            
            SetColumnValue(Columns.Acumulacao, value)
        End Set
    End Property
      
    ''' <summary>
    ''' ApoioEducativo uses the Boolean pattern, with False returned for null.
    ''' </summary>
    <XmlAttribute("ApoioEducativo")> _
    Public Property ApoioEducativo() As Boolean
        Get
            Dim val As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ApoioEducativo)
            If Not val.HasValue Then
                Return False
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Boolean)
            
            SetColumnValue(Columns.ApoioEducativo, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Lets callers separate an unanswered ApoioEducativo from an explicit False.
    ''' </summary>
    <XmlIgnore()>
    Public Property ApoioEducativoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Boolean))(Columns.ApoioEducativo) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.ApoioEducativo, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Boolean))(Columns.ApoioEducativo) Is Nothing Then
                SetColumnValue(Columns.ApoioEducativo, False)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' HorasLectivas and HorasNLectivas are independent integer columns. No range or total check is
    ''' applied, so any Integer, including a negative one, is passed to the column.
    ''' </summary>
    <XmlAttribute("HorasLectivas")> _
    Public Property HorasLectivas() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.HorasLectivas, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' A null HorasLectivas reads as 0 hours. Only this flag shows whether the hours were ever
    ''' recorded.
    ''' </summary>
    <XmlIgnore()>
    Public Property HorasLectivasHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.HorasLectivas, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.HorasLectivas) Is Nothing Then
                SetColumnValue(Columns.HorasLectivas, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' HorasNLectivas uses the integer pattern, and its null also reads as 0.
    ''' </summary>
    <XmlAttribute("HorasNLectivas")> _
    Public Property HorasNLectivas() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.HorasNLectivas, value)
        End Set
    End Property
  
        
    <XmlIgnore()>
    Public Property HorasNLectivasHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.HorasNLectivas, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.HorasNLectivas) Is Nothing Then
                SetColumnValue(Columns.HorasNLectivas, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' IDEscolaSituacao is a separate column from Escola and Situacao, and none of these setters
    ''' keeps them consistent.
    ''' </summary>
    <XmlAttribute("IDEscolaSituacao")> _
    Public Property IDEscolaSituacao() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscolaSituacao)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.IDEscolaSituacao, value)
        End Set
    End Property
  
        
    <XmlIgnore()>
    Public Property IDEscolaSituacaoHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscolaSituacao) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.IDEscolaSituacao, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscolaSituacao) Is Nothing Then
                SetColumnValue(Columns.IDEscolaSituacao, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' DescontaSS and TaxaSS are written independently. TaxaSS can hold a rate while DescontaSS is
    ''' False or null.
    ''' </summary>
    <XmlAttribute("DescontaSS")> _
    Public Property DescontaSS() As Boolean
        Get
            Dim val As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaSS)
            If Not val.HasValue Then
                Return False
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Boolean)
            
            SetColumnValue(Columns.DescontaSS, value)
        End Set
    End Property
  
        
    <XmlIgnore()>
    Public Property DescontaSSHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaSS) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.DescontaSS, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Boolean))(Columns.DescontaSS) Is Nothing Then
                SetColumnValue(Columns.DescontaSS, False)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' TaxaSS is an integer, so fractional rates cannot be stored through this property, and a null
    ''' column reads as 0.
    ''' </summary>
    <XmlAttribute("TaxaSS")> _
    Public Property TaxaSS() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TaxaSS)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            SetColumnValue(Columns.TaxaSS, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' Use this to distinguish a TaxaSS that was never set from a stored rate of 0.
    ''' </summary>
    <XmlIgnore()>
    Public Property TaxaSSHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Integer))(Columns.TaxaSS) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.TaxaSS, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Integer))(Columns.TaxaSS) Is Nothing Then
                SetColumnValue(Columns.TaxaSS, 0)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' BIVitalicio uses the Boolean pattern, so a null column reads as False.
    ''' </summary>
    <XmlAttribute("BIVitalicio")> _
    Public Property BIVitalicio() As Boolean
        Get
            Dim val As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.BIVitalicio)
            If Not val.HasValue Then
                Return False
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Boolean)
            
            SetColumnValue(Columns.BIVitalicio, value)
        End Set
    End Property
  
        
    ''' <summary>
    ''' True fills a null BIVitalicio with False. False clears it.
    ''' </summary>
    <XmlIgnore()>
    Public Property BIVitalicioHasValue() As Boolean
        Get
            If GetColumnValue(Of Nullable(Of Boolean))(Columns.BIVitalicio) Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            If Not value Then
                SetColumnValue(Columns.BIVitalicio, Nothing)
            ElseIf value And GetColumnValue(Of Nullable(Of Boolean))(Columns.BIVitalicio) Is Nothing Then
                SetColumnValue(Columns.BIVitalicio, False)
            End If
        End Set
    End Property
  
    
    
    ''' <summary>
    ''' Unlike the Integer properties above it, TipoCarreira has no HasValue companion in this file.
    ''' A null column and a stored 0 both read as 0 through this getter.
    ''' </summary>
    <XmlAttribute("TipoCarreira")> _
    Public Property TipoCarreira() As Integer
        Get
            Dim val As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoCarreira)
            If Not val.HasValue Then
                Return 0
            Else
                Return val
            End If
        End Get
        Set(ByVal value As Integer)
            
            ' Writes unconditionally. Storing null for TipoCarreira requires calling
            ' SetColumnValue(Columns.TipoCarreira, Nothing) directly.
            SetColumnValue(Columns.TipoCarreira, value)
        End Set
    End Property
  
    
    
End Class

End Namespace
