Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaAvaliacaoDesempenhos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaAvaliacaoDesempenho
		Inherits ActiveRecord(Of TabelaAvaliacaoDesempenho)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema has to exist before SetDefaults runs,
		''' because defaults are applied to the columns that schema defines. MarkNew comes last so
		''' that a later save treats the object as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only True applies defaults, through ForceDefaults. With False this overload never
		''' reaches InitSetDefaults, so no defaults are applied and all five columns start unset.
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
		''' Loads an existing row through LoadByKey, matched against the
		''' PK_TabelaAvaliacaoDesempenho key. SetDefaults runs before the load, and no MarkNew
		''' follows, unlike the blank constructors.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any one column through LoadByParam, for example Columns.AnoLectivo with a year
		''' value. Passing a string from Columns keeps the name identical to the one declared in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It does no work once the schema exists, because
		''' GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. This lets shared members such
		''' as CreateQuery and the typed column properties work before any record has been
		''' constructed.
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
		''' Describes table TabelaAvaliacaoDesempenhos in dbo on the SubSonicProviderPessoal
		''' provider. The order of the Add calls fixes each column's position: AnoCivil 0, key 1,
		''' Nota 2, AnoLectivo 3, Docente 4. The typed column properties below read those positions,
		''' so reordering or inserting a column here shifts them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaAvaliacaoDesempenhos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				' This is the only non-nullable column. AutoIncrement marks its value as coming
				' from the database, so a new record needs no key set before insert.
				Dim colvarPk_TabelaAvaliacaoDesempenho As New TableSchema.TableColumn(schema)
				colvarPk_TabelaAvaliacaoDesempenho.ColumnName = "PK_TabelaAvaliacaoDesempenho"
				colvarPk_TabelaAvaliacaoDesempenho.DataType = DbType.Int32
				colvarPk_TabelaAvaliacaoDesempenho.MaxLength = 0
				colvarPk_TabelaAvaliacaoDesempenho.AutoIncrement = True
				colvarPk_TabelaAvaliacaoDesempenho.IsNullable = False
				colvarPk_TabelaAvaliacaoDesempenho.IsPrimaryKey = True
				colvarPk_TabelaAvaliacaoDesempenho.IsForeignKey = False
				colvarPk_TabelaAvaliacaoDesempenho.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaAvaliacaoDesempenho)

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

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

				Dim colvarDocente As New TableSchema.TableColumn(schema)
				colvarDocente.ColumnName = "Docente"
				colvarDocente.DataType = DbType.Boolean
				colvarDocente.MaxLength = 0
				colvarDocente.AutoIncrement = False
				colvarDocente.IsNullable = True
				colvarDocente.IsPrimaryKey = False
				colvarDocente.IsForeignKey = False
				colvarDocente.IsReadOnly = False
				schema.Columns.Add(colvarDocente)

				' Assigning BaseSchema is what makes later Schema reads skip rebuilding. The same
				' table name is then used to register the schema with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaAvaliacaoDesempenhos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on each call. It goes through Schema, so the table definition is
		''' built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL AnoCivil reads as 0, so a stored 0 and a missing value look the same here;
		''' AnoCivilHasValue separates them. Setting any value, 0 included, makes the column
		''' non-null.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL. Setting True writes 0 only when the column is NULL, so a
		''' stored 2012 stays 2012. XmlIgnore leaves this out of XML, so a NULL serializes as the
		''' getter's 0, and after reading the XML back the column holds 0 rather than NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no NULL fallback, unlike the other numeric properties,
		''' which matches the key's non-nullable declaration.
		''' </summary>
		<XmlAttribute("Pk_TabelaAvaliacaoDesempenho")> _
		Public Property Pk_TabelaAvaliacaoDesempenho() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaAvaliacaoDesempenho)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaAvaliacaoDesempenho, value)
			End Set
		End Property

		''' <summary>
		''' No NULL substitution is done for Nota; the value goes through GetColumnValue untouched,
		''' unlike the number and Boolean properties.
		''' </summary>
		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		''' <summary>
		''' AnoLectivo follows the same rule as AnoCivil: NULL reads as 0, and AnoLectivoHasValue
		''' tells the two apart.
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
		''' A NULL Docente reads as False, the same as a stored False, so code that needs three
		''' states must check DocenteHasValue.
		''' </summary>
		<XmlAttribute("Docente")> _
		Public Property Docente() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Docente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Docente, value)
			End Set
		End Property

		''' <summary>
		''' When switched on from NULL this writes False as the placeholder. An existing True or
		''' False is kept, and switching off stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DocenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Docente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Docente)
				If Not value Then
					SetColumnValue(Columns.Docente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Docente, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns a column by position in Schema.Columns. These
		''' positions hold only while GetTableSchema adds the columns in the same order.
		''' </summary>
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TabelaAvaliacaoDesempenhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used by every property accessor. Each one must equal the
		''' ColumnName set in GetTableSchema, including the uppercase "PK_" prefix, even though the
		''' property is spelled Pk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and every other
			''' member here is Shared, so this field is what lets the structure compile.
			''' </summary>
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Pk_TabelaAvaliacaoDesempenho As String = "PK_TabelaAvaliacaoDesempenho"
			Public Shared Nota As String = "Nota"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Docente As String = "Docente"
		End Structure
#End Region
	End Class
End Namespace
