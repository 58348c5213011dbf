Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_Acessos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_Acesso
		Inherits ActiveRecord(Of Me_Acesso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Follows the same sequence as the other record type: build the schema, apply defaults,
		''' then mark the record new so a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Forces database defaults only when useDatabaseDefaults is True. With False, the record
		''' starts with no defaults applied because SetDefaults is skipped.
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
		''' Loads by the value of PK_MEAcessos, the column flagged as primary key, not by
		''' PK_MeAcesso. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column name and value; pass names from the Columns structure so
		''' their spelling matches the schema.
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
		''' Builds the schema lazily, so shared callers such as CreateQuery and the typed columns
		''' work without an instance.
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
		''' Builds the ME_Acessos metadata once and registers it under "ME_Acessos" with the
		''' SubSonicProviderPessoal provider. Here the primary key is the first column (index 0),
		''' and the typed column properties depend on this Add order for indices 0 to 6.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_Acessos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-incremented and not nullable, so the database supplies
				' its value on insert.
				Dim colvarPk_MEAcessos As New TableSchema.TableColumn(schema)
				colvarPk_MEAcessos.ColumnName = "PK_MEAcessos"
				colvarPk_MEAcessos.DataType = DbType.Int32
				colvarPk_MEAcessos.MaxLength = 0
				colvarPk_MEAcessos.AutoIncrement = True
				colvarPk_MEAcessos.IsNullable = False
				colvarPk_MEAcessos.IsPrimaryKey = True
				colvarPk_MEAcessos.IsForeignKey = False
				colvarPk_MEAcessos.IsReadOnly = False
				schema.Columns.Add(colvarPk_MEAcessos)

				Dim colvarCodVinc As New TableSchema.TableColumn(schema)
				colvarCodVinc.ColumnName = "CodVinc"
				colvarCodVinc.DataType = DbType.Int32
				colvarCodVinc.MaxLength = 0
				colvarCodVinc.AutoIncrement = False
				colvarCodVinc.IsNullable = True
				colvarCodVinc.IsPrimaryKey = False
				colvarCodVinc.IsForeignKey = False
				colvarCodVinc.IsReadOnly = False
				schema.Columns.Add(colvarCodVinc)

				Dim colvarVinculoContinente As New TableSchema.TableColumn(schema)
				colvarVinculoContinente.ColumnName = "VinculoContinente"
				colvarVinculoContinente.DataType = DbType.String
				colvarVinculoContinente.MaxLength = 0
				colvarVinculoContinente.AutoIncrement = False
				colvarVinculoContinente.IsNullable = True
				colvarVinculoContinente.IsPrimaryKey = False
				colvarVinculoContinente.IsForeignKey = False
				colvarVinculoContinente.IsReadOnly = False
				schema.Columns.Add(colvarVinculoContinente)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				Dim colvarCodigoMISI As New TableSchema.TableColumn(schema)
				colvarCodigoMISI.ColumnName = "CodigoMISI"
				colvarCodigoMISI.DataType = DbType.String
				colvarCodigoMISI.MaxLength = 0
				colvarCodigoMISI.AutoIncrement = False
				colvarCodigoMISI.IsNullable = True
				colvarCodigoMISI.IsPrimaryKey = False
				colvarCodigoMISI.IsForeignKey = False
				colvarCodigoMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoMISI)

				Dim colvarVinculoIlhas As New TableSchema.TableColumn(schema)
				colvarVinculoIlhas.ColumnName = "VinculoIlhas"
				colvarVinculoIlhas.DataType = DbType.String
				colvarVinculoIlhas.MaxLength = 0
				colvarVinculoIlhas.AutoIncrement = False
				colvarVinculoIlhas.IsNullable = True
				colvarVinculoIlhas.IsPrimaryKey = False
				colvarVinculoIlhas.IsForeignKey = False
				colvarVinculoIlhas.IsReadOnly = False
				schema.Columns.Add(colvarVinculoIlhas)

				' A separate nullable integer column that is not a key despite its name.
				' PK_MeAcesso and PK_MEAcessos are distinct columns and must not be swapped in
				' column name strings.
				Dim colvarPk_MeAcesso As New TableSchema.TableColumn(schema)
				colvarPk_MeAcesso.ColumnName = "PK_MeAcesso"
				colvarPk_MeAcesso.DataType = DbType.Int32
				colvarPk_MeAcesso.MaxLength = 0
				colvarPk_MeAcesso.AutoIncrement = False
				colvarPk_MeAcesso.IsNullable = True
				colvarPk_MeAcesso.IsPrimaryKey = False
				colvarPk_MeAcesso.IsForeignKey = False
				colvarPk_MeAcesso.IsReadOnly = False
				schema.Columns.Add(colvarPk_MeAcesso)

				' Setting BaseSchema stops the Schema property from rebuilding on later calls.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_Acessos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the key column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_MEAcessos")> _
		Public Property Pk_MEAcessos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MEAcessos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MEAcessos, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; CodVincHasValue tells a stored 0 apart from null.
		''' </summary>
		<XmlAttribute("CodVinc")> _
		Public Property CodVinc() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodVinc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodVinc, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True writes 0 only if it is currently null, so an
		''' existing value such as 7 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodVincHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodVinc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodVinc)
				If Not value Then
					SetColumnValue(Columns.CodVinc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodVinc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A string column; a null value reads as Nothing, with no fallback.
		''' </summary>
		<XmlAttribute("VinculoContinente")> _
		Public Property VinculoContinente() As String
			Get
				Return GetColumnValue(Of String)(Columns.VinculoContinente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.VinculoContinente, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		<XmlAttribute("CodigoMISI")> _
		Public Property CodigoMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoMISI, value)
			End Set
		End Property

		<XmlAttribute("VinculoIlhas")> _
		Public Property VinculoIlhas() As String
			Get
				Return GetColumnValue(Of String)(Columns.VinculoIlhas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.VinculoIlhas, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping. This is the non-key column, so changing it does not
		''' change the key the record is loaded or saved by.
		''' </summary>
		<XmlAttribute("Pk_MeAcesso")> _
		Public Property Pk_MeAcesso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_MeAcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MeAcesso, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as CodVincHasValue: False writes null, and True fills in 0 only into a null
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_MeAcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_MeAcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_MeAcesso)
				If Not value Then
					SetColumnValue(Columns.Pk_MeAcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_MeAcesso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the primary key here because it was added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_MEAcessosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodVincColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property VinculoContinenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property VinculoIlhasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 refers to the non-key PK_MeAcesso column, the last one added.
		''' </summary>
		Public Shared ReadOnly Property Pk_MeAcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must match its ColumnName spelling exactly. Pk_MEAcessos and Pk_MeAcesso
		''' name two different columns, and only the first is the key.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MEAcessos As String = "PK_MEAcessos"
			Public Shared CodVinc As String = "CodVinc"
			Public Shared VinculoContinente As String = "VinculoContinente"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared CodigoMISI As String = "CodigoMISI"
			Public Shared VinculoIlhas As String = "VinculoIlhas"
			Public Shared Pk_MeAcesso As String = "PK_MeAcesso"
		End Structure
#End Region
	End Class
End Namespace
