Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the ArmazenamentoDadosAnalogoDisciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ArmazenamentoDadosAnalogoDisciplina
		Inherits ActiveRecord(Of ArmazenamentoDadosAnalogoDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank row. The shared schema is built first, so every later column access finds
		''' the table metadata. Defaults are applied next. MarkNew comes last, so a later Save from
		''' the ActiveRecord base inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults fills columns from the schema's declared
		''' defaults. When it is False, no defaults are applied at all, unlike the parameterless
		''' constructor, which always calls SetDefaults. In both cases the record ends up marked as
		''' new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Kept as one step so the constructors that apply defaults share the same call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. SetSQLProps must run before LoadByKey
		''' because loading maps database columns through the schema. Defaults are set before the
		''' load, so any column the load fills replaces its default.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals columnValue. The name should come from the
		''' Columns structure, for example Columns.Fk_Disciplina, so it matches the database
		''' spelling "FK_Disciplina" and not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through this method. GetTableSchema only
		''' builds when IsSchemaInitialized is False, so repeated calls do not rebuild the metadata.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets shared helpers such as CreateQuery
		''' and the typed column properties work before any instance has been constructed.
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
		''' Describes the dbo table once per type, bound to the "SubSonicProviderImagens" provider.
		''' The order in which columns are added fixes their positions, 0 for the key through 6 for
		''' Valor3P. The Typed Columns properties read by those positions, so adding or reordering a
		''' column here means renumbering them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ArmazenamentoDadosAnalogoDisciplina", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an auto-increment Int32 and the only column declared non-nullable, so
				' the database supplies its value on insert.
				Dim colvarPk_ArmazenamentoDadosAnalogoDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.ColumnName = "PK_ArmazenamentoDadosAnalogoDisciplina"
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.DataType = DbType.Int32
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.MaxLength = 0
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.AutoIncrement = True
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.IsNullable = False
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.IsPrimaryKey = True
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.IsForeignKey = False
				colvarPk_ArmazenamentoDadosAnalogoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_ArmazenamentoDadosAnalogoDisciplina)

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

				' A foreign-key column records only the referenced table name, here I_Ano. It is
				' nullable, so a row can be saved with no linked year.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = True
				colvarFk_Ano.IsReadOnly = False
				colvarFk_Ano.ForeignKeyTableName = "I_Ano"
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "I_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				' Valor1P, Valor2P and Valor3P are declared identically as nullable decimals. They
				' differ only in name and position (4, 5, 6).
				Dim colvarValor1P As New TableSchema.TableColumn(schema)
				colvarValor1P.ColumnName = "Valor1P"
				colvarValor1P.DataType = DbType.Decimal
				colvarValor1P.MaxLength = 0
				colvarValor1P.AutoIncrement = False
				colvarValor1P.IsNullable = True
				colvarValor1P.IsPrimaryKey = False
				colvarValor1P.IsForeignKey = False
				colvarValor1P.IsReadOnly = False
				schema.Columns.Add(colvarValor1P)

				Dim colvarValor2P As New TableSchema.TableColumn(schema)
				colvarValor2P.ColumnName = "Valor2P"
				colvarValor2P.DataType = DbType.Decimal
				colvarValor2P.MaxLength = 0
				colvarValor2P.AutoIncrement = False
				colvarValor2P.IsNullable = True
				colvarValor2P.IsPrimaryKey = False
				colvarValor2P.IsForeignKey = False
				colvarValor2P.IsReadOnly = False
				schema.Columns.Add(colvarValor2P)

				Dim colvarValor3P As New TableSchema.TableColumn(schema)
				colvarValor3P.ColumnName = "Valor3P"
				colvarValor3P.DataType = DbType.Decimal
				colvarValor3P.MaxLength = 0
				colvarValor3P.AutoIncrement = False
				colvarValor3P.IsNullable = True
				colvarValor3P.IsPrimaryKey = False
				colvarValor3P.IsForeignKey = False
				colvarValor3P.IsReadOnly = False
				schema.Columns.Add(colvarValor3P)

				' BaseSchema is set and the schema is registered with the provider under the table
				' name only after all seven columns have been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("ArmazenamentoDadosAnalogoDisciplina", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a SubSonic Query over this table. It goes through Schema so the table metadata
		''' exists even if nothing else has touched the class yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the key as a plain Integer with no NULL handling, which matches its non-nullable
		''' declaration.
		''' </summary>
		<XmlAttribute("Pk_ArmazenamentoDadosAnalogoDisciplina")> _
		Public Property Pk_ArmazenamentoDadosAnalogoDisciplina() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ArmazenamentoDadosAnalogoDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ArmazenamentoDadosAnalogoDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column as Nullable(Of Integer) and turns a database NULL into 0. Through this
		''' property a stored 0 and a NULL look the same; AnoLectivoHasValue tells them apart.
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
		''' The getter is True when the column is not NULL. Setting False stores Nothing. Setting
		''' True only replaces NULL with 0 and leaves an existing value alone. For example, NULL set
		''' True becomes 0, while 7 set True stays 7.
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
		''' Same NULL-to-0 rule as AnoLectivo, so a reading of 0 may mean there is no linked I_Ano
		''' row.
		''' </summary>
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

		''' <summary>
		''' Same toggle rule as AnoLectivoHasValue, applied to FK_Ano.
		''' </summary>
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

		''' <summary>
		''' NULL reads as 0. Check Fk_DisciplinaHasValue before treating 0 as a real subject key.
		''' </summary>
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A decimal getter that returns 0 when the column is NULL. Valor2P and Valor3P below
		''' follow the same pattern.
		''' </summary>
		<XmlAttribute("Valor1P")> _
		Public Property Valor1P() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor1P, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL Valor1P stores 0. Setting False clears the column to NULL
		''' whatever it held.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor1P)
				If Not value Then
					SetColumnValue(Columns.Valor1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1P, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Valor2P")> _
		Public Property Valor2P() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor2P, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Valor2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor2P)
				If Not value Then
					SetColumnValue(Columns.Valor2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2P, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Valor3P")> _
		Public Property Valor3P() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor3P, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Valor3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor3P)
				If Not value Then
					SetColumnValue(Columns.Valor3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor3P, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors index the schema by position, so they depend on the add order in
		''' GetTableSchema. For example, index 3 is FK_Disciplina because it was the fourth column
		''' added.
		''' </summary>
		Public Shared ReadOnly Property Pk_ArmazenamentoDadosAnalogoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Valor1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Valor3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names used by GetColumnValue, SetColumnValue and
		''' LoadByParam. Member names differ in case from the column names (Fk_Ano versus "FK_Ano"),
		''' so always pass these strings rather than property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB structure must declare at least one instance member. This field satisfies that
			''' rule; only the shared strings are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ArmazenamentoDadosAnalogoDisciplina As String = "PK_ArmazenamentoDadosAnalogoDisciplina"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Valor1P As String = "Valor1P"
			Public Shared Valor2P As String = "Valor2P"
			Public Shared Valor3P As String = "Valor3P"
		End Structure
#End Region
	End Class
End Namespace
