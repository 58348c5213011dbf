Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_DistribuicaoCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DistribuicaoCurricular
		Inherits ActiveRecord(Of DistribuicaoCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record in three steps. The schema is ensured first, then the column
		''' defaults are applied, and the record is marked new so that a later Save inserts a row
		''' rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Database
		''' defaults are forced only when useDatabaseDefaults is True; otherwise the columns are
		''' left as they are. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The key and column constructors also go through this wrapper, so they apply the same
		''' defaults as the parameterless one before loading.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_DistribuicaoCurricular equals keyID. Defaults are applied first,
		''' and the load then fills the columns from the row it reads.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column whose name is given as in the Columns structure, for example
		''' Columns.Fk_Escola, which is "FK_Escola", compared with columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the table schema exists before defaults are set
		''' or a row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when none is set yet. This lets the typed column
		''' properties and CreateQuery work before any record is constructed.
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
			' The guard keeps the schema from being built and registered with the provider a
			' second time once it is initialized.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProvider". The registration at
				' the end of this method looks up the provider by the same name, so the two names
				' must match.
				Dim schema As New TableSchema.Table("C_DistribuicaoCurricular", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is a non-nullable Int32 that auto-increments, so the database assigns it
				' on insert and its property reads it as a plain Integer.
				Dim colvarPk_DistribuicaoCurricular As New TableSchema.TableColumn(schema)
				colvarPk_DistribuicaoCurricular.ColumnName = "PK_DistribuicaoCurricular"
				colvarPk_DistribuicaoCurricular.DataType = DbType.Int32
				colvarPk_DistribuicaoCurricular.MaxLength = 0
				colvarPk_DistribuicaoCurricular.AutoIncrement = True
				colvarPk_DistribuicaoCurricular.IsNullable = False
				colvarPk_DistribuicaoCurricular.IsPrimaryKey = True
				colvarPk_DistribuicaoCurricular.IsForeignKey = False
				colvarPk_DistribuicaoCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_DistribuicaoCurricular)

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				' FK_MatrizCurricular and FK_Escola are the only columns flagged as foreign keys,
				' referring to C_MatrizCurricular and D_Escola. Both are nullable.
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

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarCargaHorariaMaxima As New TableSchema.TableColumn(schema)
				colvarCargaHorariaMaxima.ColumnName = "CargaHorariaMaxima"
				colvarCargaHorariaMaxima.DataType = DbType.Int32
				colvarCargaHorariaMaxima.MaxLength = 0
				colvarCargaHorariaMaxima.AutoIncrement = False
				colvarCargaHorariaMaxima.IsNullable = True
				colvarCargaHorariaMaxima.IsPrimaryKey = False
				colvarCargaHorariaMaxima.IsForeignKey = False
				colvarCargaHorariaMaxima.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaMaxima)

				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				' The order of the Add calls above fixes each column's position: PK 0, Ano 1,
				' FK_MatrizCurricular 2, FK_Escola 3, CargaHorariaMaxima 4, Ordem 5. The typed
				' column properties index by these numbers, so inserting or reordering a column
				' shifts them all.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("C_DistribuicaoCurricular", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema on demand, so a query can be created without first
		''' making a record.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no NULL handling, which matches the column's IsNullable =
		''' False.
		''' </summary>
		<XmlAttribute("Pk_DistribuicaoCurricular")> _
		Public Property Pk_DistribuicaoCurricular() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DistribuicaoCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DistribuicaoCurricular, value)
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' A NULL Ano reads as 0, so a 0 here can mean NULL or a stored zero. AnoHasValue
				' tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML. Only the Ano attribute is serialized, and its getter writes a NULL
		''' column as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL
				' and otherwise keeps the stored value. For example, with Ano NULL, AnoHasValue =
				' True leaves Ano at 0; with Ano 7 it stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' A NULL key reads as 0. Check Fk_MatrizCurricularHasValue before treating 0 as a
				' stored key.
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
				' Follows the same rule as AnoHasValue: False clears the key to NULL, and True
				' fills in 0 only when the key is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL FK_Escola reads as 0, the same as a stored 0. Fk_EscolaHasValue separates
				' the two.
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

		<XmlAttribute("CargaHorariaMaxima")> _
		Public Property CargaHorariaMaxima() As Integer
			Get
				' NULL reads as 0. Assigning any Integer, 0 included, stores it as a non-NULL
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaMaxima)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHorariaMaxima, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CargaHorariaMaximaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaMaxima) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaMaxima)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaMaxima, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaMaxima, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' Ordem is nullable like the other non-key integers, so an unset order reads as 0.
				' Use OrdemHasValue to tell it from an explicit 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 assumes the key is the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DistribuicaoCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaMaximaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties and LoadByParam use. The case of a
		''' name can differ from its property: Fk_MatrizCurricular maps to "FK_MatrizCurricular".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must have at least one instance member. This field provides
			''' it and holds no data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DistribuicaoCurricular As String = "PK_DistribuicaoCurricular"
			Public Shared Ano As String = "Ano"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared CargaHorariaMaxima As String = "CargaHorariaMaxima"
			Public Shared Ordem As String = "Ordem"
		End Structure
#End Region
	End Class
End Namespace
