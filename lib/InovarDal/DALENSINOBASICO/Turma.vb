Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Turma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Turma
		Inherits ActiveRecord(Of Turma)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Turma", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Turma As New TableSchema.TableColumn(schema)
				colvarPk_Turma.ColumnName = "PK_Turma"
				colvarPk_Turma.DataType = DbType.Int32
				colvarPk_Turma.MaxLength = 0
				colvarPk_Turma.AutoIncrement = True
				colvarPk_Turma.IsNullable = False
				colvarPk_Turma.IsPrimaryKey = True
				colvarPk_Turma.IsForeignKey = False
				colvarPk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarPk_Turma)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarDTDiaSemanaAtende As New TableSchema.TableColumn(schema)
				colvarDTDiaSemanaAtende.ColumnName = "DTDiaSemanaAtende"
				colvarDTDiaSemanaAtende.DataType = DbType.Int32
				colvarDTDiaSemanaAtende.MaxLength = 0
				colvarDTDiaSemanaAtende.AutoIncrement = False
				colvarDTDiaSemanaAtende.IsNullable = True
				colvarDTDiaSemanaAtende.IsPrimaryKey = False
				colvarDTDiaSemanaAtende.IsForeignKey = False
				colvarDTDiaSemanaAtende.IsReadOnly = False
				schema.Columns.Add(colvarDTDiaSemanaAtende)

				Dim colvarDadosExtra As New TableSchema.TableColumn(schema)
				colvarDadosExtra.ColumnName = "DadosExtra"
				colvarDadosExtra.DataType = DbType.String
				colvarDadosExtra.MaxLength = 0
				colvarDadosExtra.AutoIncrement = False
				colvarDadosExtra.IsNullable = True
				colvarDadosExtra.IsPrimaryKey = False
				colvarDadosExtra.IsForeignKey = False
				colvarDadosExtra.IsReadOnly = False
				schema.Columns.Add(colvarDadosExtra)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_Gestor As New TableSchema.TableColumn(schema)
				colvarFk_Gestor.ColumnName = "FK_Gestor"
				colvarFk_Gestor.DataType = DbType.Int32
				colvarFk_Gestor.MaxLength = 0
				colvarFk_Gestor.AutoIncrement = False
				colvarFk_Gestor.IsNullable = True
				colvarFk_Gestor.IsPrimaryKey = False
				colvarFk_Gestor.IsForeignKey = False
				colvarFk_Gestor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Gestor)

				Dim colvarFk_ProfessorDirectorTurma As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDirectorTurma.ColumnName = "FK_ProfessorDirectorTurma"
				colvarFk_ProfessorDirectorTurma.DataType = DbType.Int32
				colvarFk_ProfessorDirectorTurma.MaxLength = 0
				colvarFk_ProfessorDirectorTurma.AutoIncrement = False
				colvarFk_ProfessorDirectorTurma.IsNullable = True
				colvarFk_ProfessorDirectorTurma.IsPrimaryKey = False
				colvarFk_ProfessorDirectorTurma.IsForeignKey = False
				colvarFk_ProfessorDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDirectorTurma)

				Dim colvarFk_ProfessorSubDirectorTurma As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSubDirectorTurma.ColumnName = "FK_ProfessorSubDirectorTurma"
				colvarFk_ProfessorSubDirectorTurma.DataType = DbType.Int32
				colvarFk_ProfessorSubDirectorTurma.MaxLength = 0
				colvarFk_ProfessorSubDirectorTurma.AutoIncrement = False
				colvarFk_ProfessorSubDirectorTurma.IsNullable = True
				colvarFk_ProfessorSubDirectorTurma.IsPrimaryKey = False
				colvarFk_ProfessorSubDirectorTurma.IsForeignKey = False
				colvarFk_ProfessorSubDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSubDirectorTurma)

				Dim colvarHoraInicioDTAtende As New TableSchema.TableColumn(schema)
				colvarHoraInicioDTAtende.ColumnName = "HoraInicioDTAtende"
				colvarHoraInicioDTAtende.DataType = DbType.String
				colvarHoraInicioDTAtende.MaxLength = 0
				colvarHoraInicioDTAtende.AutoIncrement = False
				colvarHoraInicioDTAtende.IsNullable = True
				colvarHoraInicioDTAtende.IsPrimaryKey = False
				colvarHoraInicioDTAtende.IsForeignKey = False
				colvarHoraInicioDTAtende.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicioDTAtende)

				Dim colvarHoraTermoDTAtende As New TableSchema.TableColumn(schema)
				colvarHoraTermoDTAtende.ColumnName = "HoraTermoDTAtende"
				colvarHoraTermoDTAtende.DataType = DbType.String
				colvarHoraTermoDTAtende.MaxLength = 0
				colvarHoraTermoDTAtende.AutoIncrement = False
				colvarHoraTermoDTAtende.IsNullable = True
				colvarHoraTermoDTAtende.IsPrimaryKey = False
				colvarHoraTermoDTAtende.IsForeignKey = False
				colvarHoraTermoDTAtende.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermoDTAtende)

				Dim colvarMigrouTurmaParaNovoAno As New TableSchema.TableColumn(schema)
				colvarMigrouTurmaParaNovoAno.ColumnName = "MigrouTurmaParaNovoAno"
				colvarMigrouTurmaParaNovoAno.DataType = DbType.Boolean
				colvarMigrouTurmaParaNovoAno.MaxLength = 0
				colvarMigrouTurmaParaNovoAno.AutoIncrement = False
				colvarMigrouTurmaParaNovoAno.IsNullable = True
				colvarMigrouTurmaParaNovoAno.IsPrimaryKey = False
				colvarMigrouTurmaParaNovoAno.IsForeignKey = False
				colvarMigrouTurmaParaNovoAno.IsReadOnly = False
				schema.Columns.Add(colvarMigrouTurmaParaNovoAno)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Turma", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Turma")> _
		Public Property Pk_Turma() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Turma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Turma, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DTDiaSemanaAtende")> _
		Public Property DTDiaSemanaAtende() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.DTDiaSemanaAtende, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DTDiaSemanaAtendeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DTDiaSemanaAtende)
				If Not value Then
					SetColumnValue(Columns.DTDiaSemanaAtende, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DTDiaSemanaAtende, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DadosExtra")> _
		Public Property DadosExtra() As String
			Get
				Return GetColumnValue(Of String)(Columns.DadosExtra)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DadosExtra, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Gestor")> _
		Public Property Fk_Gestor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Gestor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Gestor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_GestorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Gestor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Gestor)
				If Not value Then
					SetColumnValue(Columns.Fk_Gestor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Gestor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorDirectorTurma")> _
		Public Property Fk_ProfessorDirectorTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDirectorTurma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorSubDirectorTurma")> _
		Public Property Fk_ProfessorSubDirectorTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubDirectorTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSubDirectorTurma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorSubDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSubDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSubDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSubDirectorTurma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicioDTAtende")> _
		Public Property HoraInicioDTAtende() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicioDTAtende)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicioDTAtende, value)
			End Set
		End Property

		<XmlAttribute("HoraTermoDTAtende")> _
		Public Property HoraTermoDTAtende() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermoDTAtende)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermoDTAtende, value)
			End Set
		End Property

		<XmlAttribute("MigrouTurmaParaNovoAno")> _
		Public Property MigrouTurmaParaNovoAno() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MigrouTurmaParaNovoAno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MigrouTurmaParaNovoAno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MigrouTurmaParaNovoAnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MigrouTurmaParaNovoAno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MigrouTurmaParaNovoAno)
				If Not value Then
					SetColumnValue(Columns.MigrouTurmaParaNovoAno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MigrouTurmaParaNovoAno, False)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DTDiaSemanaAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DadosExtraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GestorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSubDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioDTAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoDTAtendeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property MigrouTurmaParaNovoAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Turma As String = "PK_Turma"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DTDiaSemanaAtende As String = "DTDiaSemanaAtende"
			Public Shared DadosExtra As String = "DadosExtra"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Gestor As String = "FK_Gestor"
			Public Shared Fk_ProfessorDirectorTurma As String = "FK_ProfessorDirectorTurma"
			Public Shared Fk_ProfessorSubDirectorTurma As String = "FK_ProfessorSubDirectorTurma"
			Public Shared HoraInicioDTAtende As String = "HoraInicioDTAtende"
			Public Shared HoraTermoDTAtende As String = "HoraTermoDTAtende"
			Public Shared MigrouTurmaParaNovoAno As String = "MigrouTurmaParaNovoAno"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
