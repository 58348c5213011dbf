Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_CalendarioReunioesOrdemTrabalhos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CalendarioReunioesOrdemTrabalho
		Inherits ActiveRecord(Of CalendarioReunioesOrdemTrabalho)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps must run before SetDefaults so the schema exists. MarkNew comes last so the
		''' first Save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. Defaults come from ForceDefaults only when
		''' useDatabaseDefaults is True, and the object is marked new either way.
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
		''' Loads by PK_CalendarioReunioesOrdemTrabalhos. The defaults set first are overwritten by
		''' the loaded values, and MarkNew is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name, for example Columns.Fk_NivelEnsino
		''' ("FK_NivelEnsino"), not the property name.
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
		''' The first access builds the schema, so shared callers such as CreateQuery and the typed
		''' column accessors need no instance.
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
		''' Runs its body only while the schema is uninitialized. After the key, the columns are
		''' added alphabetically: AnoLectivo, FK_CalendarioMomento, FK_NivelEnsino, ModifiedBy,
		''' OrdemTrabalho. The typed column accessors depend on this order by index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the same provider name as the registration below.
				Dim schema As New TableSchema.Table("P_CalendarioReunioesOrdemTrabalhos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The non-nullable, database-generated key. Every later column is nullable, which
				' is why the integer properties have HasValue companions.
				Dim colvarPk_CalendarioReunioesOrdemTrabalhos As New TableSchema.TableColumn(schema)
				colvarPk_CalendarioReunioesOrdemTrabalhos.ColumnName = "PK_CalendarioReunioesOrdemTrabalhos"
				colvarPk_CalendarioReunioesOrdemTrabalhos.DataType = DbType.Int32
				colvarPk_CalendarioReunioesOrdemTrabalhos.MaxLength = 0
				colvarPk_CalendarioReunioesOrdemTrabalhos.AutoIncrement = True
				colvarPk_CalendarioReunioesOrdemTrabalhos.IsNullable = False
				colvarPk_CalendarioReunioesOrdemTrabalhos.IsPrimaryKey = True
				colvarPk_CalendarioReunioesOrdemTrabalhos.IsForeignKey = False
				colvarPk_CalendarioReunioesOrdemTrabalhos.IsReadOnly = False
				schema.Columns.Add(colvarPk_CalendarioReunioesOrdemTrabalhos)

				' AnoLectivo is stored as an integer, not a date, and can be null.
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

				Dim colvarFk_CalendarioMomento As New TableSchema.TableColumn(schema)
				colvarFk_CalendarioMomento.ColumnName = "FK_CalendarioMomento"
				colvarFk_CalendarioMomento.DataType = DbType.Int32
				colvarFk_CalendarioMomento.MaxLength = 0
				colvarFk_CalendarioMomento.AutoIncrement = False
				colvarFk_CalendarioMomento.IsNullable = True
				colvarFk_CalendarioMomento.IsPrimaryKey = False
				colvarFk_CalendarioMomento.IsForeignKey = False
				colvarFk_CalendarioMomento.IsReadOnly = False
				schema.Columns.Add(colvarFk_CalendarioMomento)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' OrdemTrabalho is added after ModifiedBy, so it sits at index 5 even though its
				' property is declared later in the class.
				Dim colvarOrdemTrabalho As New TableSchema.TableColumn(schema)
				colvarOrdemTrabalho.ColumnName = "OrdemTrabalho"
				colvarOrdemTrabalho.DataType = DbType.Int32
				colvarOrdemTrabalho.MaxLength = 0
				colvarOrdemTrabalho.AutoIncrement = False
				colvarOrdemTrabalho.IsNullable = True
				colvarOrdemTrabalho.IsPrimaryKey = False
				colvarOrdemTrabalho.IsForeignKey = False
				colvarOrdemTrabalho.IsReadOnly = False
				schema.Columns.Add(colvarOrdemTrabalho)

				' Caching in BaseSchema stops rebuilds, and AddSchema makes the same object known
				' to the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_CalendarioReunioesOrdemTrabalhos", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema forces the schema to be built before the Query wraps it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable key, read directly as an Integer.
		''' </summary>
		<XmlAttribute("Pk_CalendarioReunioesOrdemTrabalhos")> _
		Public Property Pk_CalendarioReunioesOrdemTrabalhos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CalendarioReunioesOrdemTrabalhos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CalendarioReunioesOrdemTrabalhos, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Use AnoLectivoHasValue to tell a null from a stored 0.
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
		''' False clears to null. True fills a null with 0 and leaves an existing year unchanged.
		''' Example: AnoLectivo is null, set True, and it now holds 0.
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
		''' A null column reads as 0.
		''' </summary>
		<XmlAttribute("Fk_CalendarioMomento")> _
		Public Property Fk_CalendarioMomento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioMomento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CalendarioMomento, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-to-null and fill-with-0 rules as AnoLectivoHasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CalendarioMomentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioMomento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CalendarioMomento)
				If Not value Then
					SetColumnValue(Columns.Fk_CalendarioMomento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CalendarioMomento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0, so 0 is ambiguous without Fk_NivelEnsinoHasValue.
		''' </summary>
		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores 0, False stores null, and True with a value present is a
		''' no-op.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string with no fallback or HasValue companion.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Check OrdemTrabalhoHasValue before treating 0 as a real value.
		''' </summary>
		<XmlAttribute("OrdemTrabalho")> _
		Public Property OrdemTrabalho() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.OrdemTrabalho, value)
			End Set
		End Property

		''' <summary>
		''' Same three setter cases as the other HasValue properties, using 0 as the fill value.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemTrabalhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho)
				If Not value Then
					SetColumnValue(Columns.OrdemTrabalho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemTrabalho, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookups into Schema.Columns. Each index must match the Add order in
		''' GetTableSchema, starting with the key at 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_CalendarioReunioesOrdemTrabalhosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CalendarioMomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				' Index 4 is ModifiedBy, the fifth column added.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemTrabalhoColumn() As TableSchema.TableColumn
			Get
				' Index 5 is OrdemTrabalho, the sixth and last column added.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The database column names, in PK_ and FK_ spelling, that the properties pass to
		''' GetColumnValue and SetColumnValue. Each must equal a ColumnName in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic rule that a structure needs an instance member. The name
			''' fields are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CalendarioReunioesOrdemTrabalhos As String = "PK_CalendarioReunioesOrdemTrabalhos"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_CalendarioMomento As String = "FK_CalendarioMomento"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared OrdemTrabalho As String = "OrdemTrabalho"
		End Structure
#End Region
	End Class
End Namespace
