Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FeriasPorAnos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FeriasPorAno
		Inherits ActiveRecord(Of FeriasPorAno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema, applies defaults through SetDefaults, then calls
		''' MarkNew so the instance starts as a new record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied and only schema setup and
		''' MarkNew run; when True, ForceDefaults is used instead of SetDefaults.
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
		''' Unlike the parameterless constructors, this does not call MarkNew; the record's state is
		''' left to LoadByKey after defaults are set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column match; columnName is expected to be one of the strings in the
		''' Columns structure.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so BaseSchema exists before any column value is read
		''' or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, which lets CreateQuery and the typed column
		''' accessors work without an instance ever being constructed.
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
			' The IsSchemaInitialized guard makes the construction below run once per type; later
			' calls reuse the existing BaseSchema.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used when registering the schema at
				' the end of this method.
				Dim schema As New TableSchema.Table("FeriasPorAnos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FeriasPorAno As New TableSchema.TableColumn(schema)
				colvarPk_FeriasPorAno.ColumnName = "PK_FeriasPorAno"
				colvarPk_FeriasPorAno.DataType = DbType.Int32
				colvarPk_FeriasPorAno.MaxLength = 0
				' AutoIncrement marks the key as an identity column, non-nullable and the only
				' primary key.
				colvarPk_FeriasPorAno.AutoIncrement = True
				colvarPk_FeriasPorAno.IsNullable = False
				colvarPk_FeriasPorAno.IsPrimaryKey = True
				colvarPk_FeriasPorAno.IsForeignKey = False
				colvarPk_FeriasPorAno.IsReadOnly = False
				schema.Columns.Add(colvarPk_FeriasPorAno)

				' AnoCivil, AnoLectivo and Dias are all nullable Int32 columns, which is why their
				' properties below map null to 0 and expose a HasValue flag.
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

				Dim colvarDias As New TableSchema.TableColumn(schema)
				colvarDias.ColumnName = "Dias"
				colvarDias.DataType = DbType.Int32
				colvarDias.MaxLength = 0
				colvarDias.AutoIncrement = False
				colvarDias.IsNullable = True
				colvarDias.IsPrimaryKey = False
				colvarDias.IsForeignKey = False
				colvarDias.IsReadOnly = False
				schema.Columns.Add(colvarDias)

				' The Add order above fixes the column indexes 0 to 3 that the typed column
				' accessors rely on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FeriasPorAnos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is declared non-nullable, so it is read directly as Integer with no null check.
		''' </summary>
		<XmlAttribute("Pk_FeriasPorAno")> _
		Public Property Pk_FeriasPorAno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FeriasPorAno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FeriasPorAno, value)
			End Set
		End Property

		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				' For a row whose AnoCivil is NULL the getter returns 0, the same as a stored 0;
				' AnoCivilHasValue is the only way to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any value, 0 included, makes the column non-null.
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores Nothing; setting True only writes 0 when the column is
				' null, so an existing 2020 stays 2020.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' Same null-to-0 mapping as AnoCivil: a NULL AnoLectivo reads as 0.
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
				' Same rule as AnoCivilHasValue: True fills only a null with 0, False clears to
				' Nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Dias")> _
		Public Property Dias() As Integer
			Get
				' A NULL Dias reads as 0, so check DiasHasValue before treating 0 as a real count.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Dias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Dias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Dias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True leaves an existing Dias value untouched and turns only a null into 0; False
				' stores Nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Dias)
				If Not value Then
					SetColumnValue(Columns.Dias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dias, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These fixed indexes follow the Add order in GetTableSchema; reordering the columns there
		''' changes which column each accessor returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_FeriasPorAnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the keys passed to GetColumnValue and SetColumnValue, so each must
		''' equal the ColumnName set in GetTableSchema, including the PK_ casing.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_FeriasPorAno As String = "PK_FeriasPorAno"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Dias As String = "Dias"
		End Structure
#End Region
	End Class
End Namespace
