Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaCurricular
		Inherits ActiveRecord(Of OfertaCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built before SetDefaults and MarkNew, so both calls see all seven columns.
		''' The new record will be inserted when saved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults replaces SetDefaults only when useDatabaseDefaults is True. Otherwise the
		''' record is marked new with no defaults applied.
		''' </summary>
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

		''' <summary>
		''' SetDefaults runs first, then LoadByKey overwrites the columns with the row whose
		''' PK_OfertaCurricular equals keyID. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name from the Columns structure, for example
		''' Columns.Fk_Turma, which is "FK_Turma".
		''' </summary>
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
		''' <summary>
		''' The schema is built lazily on first use, so CreateQuery and the typed column properties
		''' can run without an instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Registers the M_OfertaCurricular table with the SubSonicProviderInovarRecorrente
		''' provider only once, guarded by IsSchemaInitialized. The seven columns are added in a
		''' fixed order that the typed column properties depend on by index. Every column except the
		''' key is nullable.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_OfertaCurricular", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_OfertaCurricular As New TableSchema.TableColumn(schema)
				colvarPk_OfertaCurricular.ColumnName = "PK_OfertaCurricular"
				colvarPk_OfertaCurricular.DataType = DbType.Int32
				colvarPk_OfertaCurricular.MaxLength = 0
				colvarPk_OfertaCurricular.AutoIncrement = True
				colvarPk_OfertaCurricular.IsNullable = False
				colvarPk_OfertaCurricular.IsPrimaryKey = True
				colvarPk_OfertaCurricular.IsForeignKey = False
				colvarPk_OfertaCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaCurricular)

				Dim colvarCargaHoraria As New TableSchema.TableColumn(schema)
				colvarCargaHoraria.ColumnName = "CargaHoraria"
				' CargaHoraria is the only Double column here. Its property therefore uses
				' Nullable(Of Double), while the other nullable columns use Nullable(Of Integer).
				colvarCargaHoraria.DataType = DbType.Double
				colvarCargaHoraria.MaxLength = 0
				colvarCargaHoraria.AutoIncrement = False
				colvarCargaHoraria.IsNullable = True
				colvarCargaHoraria.IsPrimaryKey = False
				colvarCargaHoraria.IsForeignKey = False
				colvarCargaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarCargaHoraria)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' ForeignKeyTableName records which table each FK_ column points to: D_Escola
				' here, C_MatrizCurricular and M_Turma below. M_OfertaTurno in turn points back to
				' this table through FK_OfertaCurricular.
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = True
				colvarFk_MatrizCurricular.IsReadOnly = False
				colvarFk_MatrizCurricular.ForeignKeyTableName = "C_MatrizCurricular"
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "M_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarNumMaxFaltInjustificadas As New TableSchema.TableColumn(schema)
				colvarNumMaxFaltInjustificadas.ColumnName = "NumMaxFaltInjustificadas"
				colvarNumMaxFaltInjustificadas.DataType = DbType.Int32
				colvarNumMaxFaltInjustificadas.MaxLength = 0
				colvarNumMaxFaltInjustificadas.AutoIncrement = False
				colvarNumMaxFaltInjustificadas.IsNullable = True
				colvarNumMaxFaltInjustificadas.IsPrimaryKey = False
				colvarNumMaxFaltInjustificadas.IsForeignKey = False
				colvarNumMaxFaltInjustificadas.IsReadOnly = False
				schema.Columns.Add(colvarNumMaxFaltInjustificadas)

				Dim colvarNumMaximoFaltas As New TableSchema.TableColumn(schema)
				colvarNumMaximoFaltas.ColumnName = "NumMaximoFaltas"
				colvarNumMaximoFaltas.DataType = DbType.Int32
				colvarNumMaximoFaltas.MaxLength = 0
				colvarNumMaximoFaltas.AutoIncrement = False
				colvarNumMaximoFaltas.IsNullable = True
				colvarNumMaximoFaltas.IsPrimaryKey = False
				colvarNumMaximoFaltas.IsForeignKey = False
				colvarNumMaximoFaltas.IsReadOnly = False
				schema.Columns.Add(colvarNumMaximoFaltas)

				' BaseSchema is assigned before the provider registration. Both the Schema
				' property and the IsSchemaInitialized check depend on this shared state
				' afterwards.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_OfertaCurricular", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read without NULL handling because the key column is declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_OfertaCurricular")> _
		Public Property Pk_OfertaCurricular() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaCurricular, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CargaHoraria reads as 0. For example, a stored NULL and a stored 0.0 both return
		''' 0, so use CargaHorariaHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("CargaHoraria")> _
		Public Property CargaHoraria() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CargaHoraria, value)
			End Set
		End Property

		''' <summary>
		''' This flag is excluded from XML, while CargaHoraria is written as an attribute through
		''' its getter. As a result, a NULL value is serialized as 0 and reads back as a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHoraria)
				If Not value Then
					SetColumnValue(Columns.CargaHoraria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHoraria, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL FK_Escola reads as 0, which cannot be told apart from an explicit 0 without
		''' Fk_EscolaHasValue.
		''' </summary>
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

		''' <summary>
		''' A NULL value is returned as 0 under the same rule as the other nullable columns. Pair
		''' this property with Fk_MatrizCurricularHasValue.
		''' </summary>
		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL value is returned as 0, and Fk_TurmaHasValue distinguishes that case from a
		''' stored 0.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL value is returned as 0. Treating 0 as a maximum of zero, rather than as no limit,
		''' depends on NumMaxFaltInjustificadasHasValue.
		''' </summary>
		<XmlAttribute("NumMaxFaltInjustificadas")> _
		Public Property NumMaxFaltInjustificadas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMaxFaltInjustificadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumMaxFaltInjustificadas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumMaxFaltInjustificadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumMaxFaltInjustificadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMaxFaltInjustificadas)
				If Not value Then
					SetColumnValue(Columns.NumMaxFaltInjustificadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumMaxFaltInjustificadas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL value is returned as 0, the same as a stored 0. Check NumMaximoFaltasHasValue
		''' before using the value as a limit.
		''' </summary>
		<XmlAttribute("NumMaximoFaltas")> _
		Public Property NumMaximoFaltas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMaximoFaltas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumMaximoFaltas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumMaximoFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumMaximoFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMaximoFaltas)
				If Not value Then
					SetColumnValue(Columns.NumMaximoFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumMaximoFaltas, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_OfertaCurricularColumn() As TableSchema.TableColumn
			Get
				' Indexes 0 to 6 follow the order of the Add calls in GetTableSchema. Inserting or
				' reordering a column there shifts every index from that point on.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NumMaxFaltInjustificadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumMaximoFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The strings must match the ColumnName values in GetTableSchema exactly, including the
		''' uppercase "PK_" and "FK_" prefixes, because every accessor looks its column up by these
		''' names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_OfertaCurricular As String = "PK_OfertaCurricular"
			Public Shared CargaHoraria As String = "CargaHoraria"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared NumMaxFaltInjustificadas As String = "NumMaxFaltInjustificadas"
			Public Shared NumMaximoFaltas As String = "NumMaximoFaltas"
		End Structure
#End Region
	End Class
End Namespace
