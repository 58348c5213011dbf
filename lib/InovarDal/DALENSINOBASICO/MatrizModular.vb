Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_MatrizModular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatrizModular
		Inherits ActiveRecord(Of MatrizModular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Registers the schema before anything else, because SetDefaults and MarkNew act on a
		''' record whose columns are looked up by name. The new record then starts from the defaults
		''' and is flagged as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This path never calls InitSetDefaults. With useDatabaseDefaults False, no defaults are
		''' applied at all, so nullable columns read through their getters fall back to 0, False or
		''' the string column's raw value.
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
		''' Loads an existing row by primary key after defaults are set, so the loaded values take
		''' their place. This path does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column, named by a Columns entry such as Columns.Fk_Curso, compared against
		''' columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared hook that the constructors and the Schema getter call so that GetTableSchema has
		''' run before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the cached BaseSchema and only builds it when it is still Nothing. This lets the
		''' shared typed column properties be read without creating a record.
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
			' The whole block runs only while the schema is uninitialised, so the nine column
			' descriptions and the provider registration happen once.
			If Not IsSchemaInitialized Then
				' Describes table C_MatrizModular in schema dbo, bound to the provider named
				' SubSonicProviderEnsinoBasico.
				Dim schema As New TableSchema.Table("C_MatrizModular", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The add order fixes the positions used by the typed column properties: 0
				' PK_MatrizModular, 1 CargaHorariaTotal, 2 Categoria, 3 FK_Curso, 4
				' FK_GrupoOpcaoModular, 5 FK_Modulo, 6 MostraModuloNaPauta, 7 Ordem, 8
				' SubCategoria. Adding a column anywhere but the end shifts every later index.
				Dim colvarPk_MatrizModular As New TableSchema.TableColumn(schema)
				colvarPk_MatrizModular.ColumnName = "PK_MatrizModular"
				colvarPk_MatrizModular.DataType = DbType.Int32
				colvarPk_MatrizModular.MaxLength = 0
				' The key is the only column that is auto-incremented and the only one that is not
				' nullable.
				colvarPk_MatrizModular.AutoIncrement = True
				colvarPk_MatrizModular.IsNullable = False
				colvarPk_MatrizModular.IsPrimaryKey = True
				colvarPk_MatrizModular.IsForeignKey = False
				colvarPk_MatrizModular.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatrizModular)

				Dim colvarCargaHorariaTotal As New TableSchema.TableColumn(schema)
				colvarCargaHorariaTotal.ColumnName = "CargaHorariaTotal"
				colvarCargaHorariaTotal.DataType = DbType.Int32
				colvarCargaHorariaTotal.MaxLength = 0
				colvarCargaHorariaTotal.AutoIncrement = False
				colvarCargaHorariaTotal.IsNullable = True
				colvarCargaHorariaTotal.IsPrimaryKey = False
				colvarCargaHorariaTotal.IsForeignKey = False
				colvarCargaHorariaTotal.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaTotal)

				Dim colvarCategoria As New TableSchema.TableColumn(schema)
				colvarCategoria.ColumnName = "Categoria"
				' Categoria is nullable but has no HasValue companion. Its property passes the
				' stored value straight through instead of substituting a placeholder.
				colvarCategoria.DataType = DbType.String
				colvarCategoria.MaxLength = 0
				colvarCategoria.AutoIncrement = False
				colvarCategoria.IsNullable = True
				colvarCategoria.IsPrimaryKey = False
				colvarCategoria.IsForeignKey = False
				colvarCategoria.IsReadOnly = False
				schema.Columns.Add(colvarCategoria)

				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = False
				colvarFk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarFk_Curso)

				Dim colvarFk_GrupoOpcaoModular As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoModular.ColumnName = "FK_GrupoOpcaoModular"
				colvarFk_GrupoOpcaoModular.DataType = DbType.Int32
				colvarFk_GrupoOpcaoModular.MaxLength = 0
				colvarFk_GrupoOpcaoModular.AutoIncrement = False
				colvarFk_GrupoOpcaoModular.IsNullable = True
				colvarFk_GrupoOpcaoModular.IsPrimaryKey = False
				colvarFk_GrupoOpcaoModular.IsForeignKey = False
				colvarFk_GrupoOpcaoModular.IsReadOnly = False
				schema.Columns.Add(colvarFk_GrupoOpcaoModular)

				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = False
				colvarFk_Modulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Modulo)

				Dim colvarMostraModuloNaPauta As New TableSchema.TableColumn(schema)
				colvarMostraModuloNaPauta.ColumnName = "MostraModuloNaPauta"
				colvarMostraModuloNaPauta.DataType = DbType.Boolean
				colvarMostraModuloNaPauta.MaxLength = 0
				colvarMostraModuloNaPauta.AutoIncrement = False
				colvarMostraModuloNaPauta.IsNullable = True
				colvarMostraModuloNaPauta.IsPrimaryKey = False
				colvarMostraModuloNaPauta.IsForeignKey = False
				colvarMostraModuloNaPauta.IsReadOnly = False
				schema.Columns.Add(colvarMostraModuloNaPauta)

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

				Dim colvarSubCategoria As New TableSchema.TableColumn(schema)
				colvarSubCategoria.ColumnName = "SubCategoria"
				colvarSubCategoria.DataType = DbType.String
				colvarSubCategoria.MaxLength = 0
				colvarSubCategoria.AutoIncrement = False
				colvarSubCategoria.IsNullable = True
				colvarSubCategoria.IsPrimaryKey = False
				colvarSubCategoria.IsForeignKey = False
				colvarSubCategoria.IsReadOnly = False
				schema.Columns.Add(colvarSubCategoria)

				' Stores the finished description where the Schema getter reads it, and registers
				' it with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_MatrizModular", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so calling CreateQuery first also triggers the one-time schema
		''' build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatrizModular")> _
		Public Property Pk_MatrizModular() As Integer
			Get
				' Read as a plain Integer with no null handling, which matches the key being
				' declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatrizModular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatrizModular, value)
			End Set
		End Property

		<XmlAttribute("CargaHorariaTotal")> _
		Public Property CargaHorariaTotal() As Integer
			Get
				' A null CargaHorariaTotal reads as 0. A total of 0 and a missing total look the
				' same here, and only CargaHorariaTotalHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHorariaTotal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CargaHorariaTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always clears the column to null. True fills in 0 only if it was null.
				' Example: stored 40, set True, and it stays 40. Stored null, set True, and it
				' becomes 0 and HasValue now reports True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaTotal)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaTotal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Categoria")> _
		Public Property Categoria() As String
			Get
				' Unlike the numeric properties, this getter applies no placeholder, so callers
				' see whatever GetColumnValue returns for a null column.
				Return GetColumnValue(Of String)(Columns.Categoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Categoria, value)
			End Set
		End Property

		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				' A null FK_Curso reads as 0, so test Fk_CursoHasValue before treating 0 as a real
				' reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing with False writes null. True on a null column writes 0, while a column
				' that already has a value is not touched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_GrupoOpcaoModular")> _
		Public Property Fk_GrupoOpcaoModular() As Integer
			Get
				' Same null-to-0 mapping as the other integer columns.
				' Fk_GrupoOpcaoModularHasValue distinguishes a real 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoModular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Applies the three-case rule: False to null, True on null to 0, True on a value
				' to no change.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoModular)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				' Null reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True only fills a null column with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MostraModuloNaPauta")> _
		Public Property MostraModuloNaPauta() As Boolean
			Get
				' A null MostraModuloNaPauta reads as False, the same as an explicit False.
				' MostraModuloNaPautaHasValue reveals which one is stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraModuloNaPauta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MostraModuloNaPauta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MostraModuloNaPautaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraModuloNaPauta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True on a null column stores False rather than True, so
				' HasValue becomes True while the getter still returns False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraModuloNaPauta)
				If Not value Then
					SetColumnValue(Columns.MostraModuloNaPauta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MostraModuloNaPauta, False)
				End If
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' A null Ordem reads as 0, so anything that orders rows by this getter places null
				' rows together with rows that store 0.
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
				' Same rule: False clears the column, and True fills a null column with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SubCategoria")> _
		Public Property SubCategoria() As String
			Get
				' Passes the stored value through unchanged, with no HasValue companion, the same
				' as Categoria.
				Return GetColumnValue(Of String)(Columns.SubCategoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SubCategoria, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatrizModularColumn() As TableSchema.TableColumn
			Get
				' Index 0 holds only while the primary key stays the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property MostraModuloNaPautaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property SubCategoriaColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column added. It is the highest valid position while the
				' table keeps nine columns.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x exists because a Visual Basic structure must have at least one instance member.
			''' The shared fields hold the exact database column names, and the property accessors
			''' use them for every read and write.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatrizModular As String = "PK_MatrizModular"
			Public Shared CargaHorariaTotal As String = "CargaHorariaTotal"
			Public Shared Categoria As String = "Categoria"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_GrupoOpcaoModular As String = "FK_GrupoOpcaoModular"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared MostraModuloNaPauta As String = "MostraModuloNaPauta"
			Public Shared Ordem As String = "Ordem"
			Public Shared SubCategoria As String = "SubCategoria"
		End Structure
#End Region
	End Class
End Namespace
