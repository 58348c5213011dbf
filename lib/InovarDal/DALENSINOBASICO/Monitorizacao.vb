Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Monitorizacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Monitorizacao
		Inherits ActiveRecord(Of Monitorizacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank M_Monitorizacao record for insertion. The schema comes first so
		''' SetDefaults has column definitions to work on, and MarkNew flags the object as not yet
		''' stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, the record starts with no defaults at all. With True,
		''' ForceDefaults is applied instead of SetDefaults. In both cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single place through which the parameterless constructor and both loading constructors
		''' apply defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_Monitorizacao equals keyID, after the schema and defaults are in
		''' place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Passing a Columns string, such as Columns.Fk_Aluno, keeps the name
		''' consistent with the schema definition.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point to schema construction, used by every constructor and by the Schema
		''' getter.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the cached BaseSchema, building it first when it is still Nothing. This lets
		''' shared members such as CreateQuery run before any instance is created.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Guarded so the table definition is built and registered with the provider only once.
			' Repeat calls do nothing.
			If Not IsSchemaInitialized Then
				' Table name and provider name here must match the AddSchema call below, or the
				' registered schema and the one held in BaseSchema would describe different
				' entries.
				Dim schema As New TableSchema.Table("M_Monitorizacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order sets each column's index: the key is 0, AnoLectivo 1, Fk_Aluno 2,
				' Fk_Descritor 3, Mes 4 and Observacaoes 5. The Typed Columns accessors depend on
				' these positions.
				Dim colvarPk_Monitorizacao As New TableSchema.TableColumn(schema)
				colvarPk_Monitorizacao.ColumnName = "PK_Monitorizacao"
				colvarPk_Monitorizacao.DataType = DbType.Int32
				colvarPk_Monitorizacao.MaxLength = 0
				colvarPk_Monitorizacao.AutoIncrement = True
				colvarPk_Monitorizacao.IsNullable = False
				colvarPk_Monitorizacao.IsPrimaryKey = True
				colvarPk_Monitorizacao.IsForeignKey = False
				colvarPk_Monitorizacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Monitorizacao)

				' This integer column and the next three are nullable. Each gets an Integer
				' property that reads NULL as 0, plus a HasValue companion.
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

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Descritor As New TableSchema.TableColumn(schema)
				colvarFk_Descritor.ColumnName = "FK_Descritor"
				colvarFk_Descritor.DataType = DbType.Int32
				colvarFk_Descritor.MaxLength = 0
				colvarFk_Descritor.AutoIncrement = False
				colvarFk_Descritor.IsNullable = True
				colvarFk_Descritor.IsPrimaryKey = False
				colvarFk_Descritor.IsForeignKey = False
				colvarFk_Descritor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Descritor)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarObservacaoes As New TableSchema.TableColumn(schema)
				colvarObservacaoes.ColumnName = "Observacaoes"
				colvarObservacaoes.DataType = DbType.String
				colvarObservacaoes.MaxLength = 0
				colvarObservacaoes.AutoIncrement = False
				colvarObservacaoes.IsNullable = True
				colvarObservacaoes.IsPrimaryKey = False
				colvarObservacaoes.IsForeignKey = False
				colvarObservacaoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacaoes)

				' BaseSchema is set before registration, so from here on the Schema getter no
				' longer calls SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Monitorizacao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema, so the query always has a built
		''' table definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable auto-increment key, read directly as Integer without the NULL-to-0 mapping
		''' used by the other integer columns.
		''' </summary>
		<XmlAttribute("Pk_Monitorizacao")> _
		Public Property Pk_Monitorizacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Monitorizacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Monitorizacao, value)
			End Set
		End Property

		''' <summary>
		''' A NULL AnoLectivo reads as 0, so callers that must tell "not set" from a real 0 check
		''' AnoLectivoHasValue instead. XML serialization goes through this getter and writes NULL
		''' as 0.
		''' </summary>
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

		''' <summary>
		''' Excluded from XML. Setting False stores NULL. Setting True stores 0 only when the column
		''' is NULL, so a present value is kept: with AnoLectivo 5, setting True leaves 5, and
		''' setting False then makes AnoLectivo read 0.
		''' </summary>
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

		''' <summary>
		''' Same NULL-to-0 mapping as AnoLectivo. A row with FK_Aluno NULL reads 0 here, and
		''' Fk_AlunoHasValue reads False.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to NULL. Setting True fills in 0 only if it was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL FK_Descritor reads as 0. Fk_DescritorHasValue distinguishes that case from a stored
		''' 0.
		''' </summary>
		<XmlAttribute("Fk_Descritor")> _
		Public Property Fk_Descritor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Descritor, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on an already set value such as 7 changes nothing. Setting True on NULL
		''' stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DescritorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor)
				If Not value Then
					SetColumnValue(Columns.Fk_Descritor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Descritor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL Mes reads as 0. Use MesHasValue to tell a missing value from a stored 0.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL in Mes. Setting True stores 0 only when Mes was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column passed through unchanged: NULL reads back as Nothing.
		''' </summary>
		<XmlAttribute("Observacaoes")> _
		Public Property Observacaoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacaoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacaoes, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional accessors, indexes 0 to 5. Each reaches the column list through Schema, so
		''' the schema is built if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_MonitorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacaoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used as keys by GetColumnValue and SetColumnValue. Each must equal
		''' a ColumnName given in GetTableSchema. Their casing follows the database, for example
		''' "FK_Aluno", not the property name Fk_Aluno.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a VB Structure needs at least one instance member. It carries no
			''' data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Monitorizacao As String = "PK_Monitorizacao"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Descritor As String = "FK_Descritor"
			Public Shared Mes As String = "Mes"
			Public Shared Observacaoes As String = "Observacaoes"
		End Structure
#End Region
	End Class
End Namespace
