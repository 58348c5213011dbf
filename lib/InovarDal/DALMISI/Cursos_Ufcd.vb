Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the Cursos_UFCD table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Cursos_Ufcd
		Inherits ActiveRecord(Of Cursos_Ufcd)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. SetSQLProps builds the fourteen-column schema before
		''' SetDefaults fills defaults, and MarkNew flags the row so the next Save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The default step depends on the flag. ForceDefaults runs when it is True, and nothing
		''' runs when it is False, because InitSetDefaults is not called on this path.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private indirection to the inherited SetDefaults, used by the parameterless and loading
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads a row by its PK_Curso_Ufcd value. The schema must exist first so LoadByKey knows
		''' which column is the key.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where one column equals columnValue. Use the Columns constants so the name
		''' matches the schema, for example Columns.CodigoUFCD, which is "CodigoUFCD".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so both the constructors and the static Schema property reach the same one-time
		''' build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is Nothing, so CreateQuery and the fourteen typed
		''' column properties work without an instance.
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
		''' Runs once per type, guarded by IsSchemaInitialized. It appends fourteen columns whose
		''' insertion order defines the indices 0 to 13 used by the typed column properties. It then
		''' stores the table in BaseSchema and registers it with the "SubSonicProviderMISI"
		''' provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The class is named Cursos_Ufcd, but the table name passed here, and to AddSchema
				' below, is "Cursos_UFCD".
				Dim schema As New TableSchema.Table("Cursos_UFCD", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key column is named PK_Curso_Ufcd, singular, unlike the class and table
				' names. It is an auto-increment, non-nullable Int32 that the database fills on
				' insert.
				Dim colvarPk_Curso_Ufcd As New TableSchema.TableColumn(schema)
				colvarPk_Curso_Ufcd.ColumnName = "PK_Curso_Ufcd"
				colvarPk_Curso_Ufcd.DataType = DbType.Int32
				colvarPk_Curso_Ufcd.MaxLength = 0
				colvarPk_Curso_Ufcd.AutoIncrement = True
				colvarPk_Curso_Ufcd.IsNullable = False
				colvarPk_Curso_Ufcd.IsPrimaryKey = True
				colvarPk_Curso_Ufcd.IsForeignKey = False
				colvarPk_Curso_Ufcd.IsReadOnly = False
				schema.Columns.Add(colvarPk_Curso_Ufcd)

				' Every column after the key is nullable. The string columns are exposed as plain
				' String properties, while the numeric ones each get a HasValue companion.
				Dim colvarArea As New TableSchema.TableColumn(schema)
				colvarArea.ColumnName = "Area"
				colvarArea.DataType = DbType.String
				colvarArea.MaxLength = 0
				colvarArea.AutoIncrement = False
				colvarArea.IsNullable = True
				colvarArea.IsPrimaryKey = False
				colvarArea.IsForeignKey = False
				colvarArea.IsReadOnly = False
				schema.Columns.Add(colvarArea)

				' A nullable Int32, read through the CargaHorariaArea property, which returns 0
				' for null.
				Dim colvarCargaHorariaArea As New TableSchema.TableColumn(schema)
				colvarCargaHorariaArea.ColumnName = "CargaHorariaArea"
				colvarCargaHorariaArea.DataType = DbType.Int32
				colvarCargaHorariaArea.MaxLength = 0
				colvarCargaHorariaArea.AutoIncrement = False
				colvarCargaHorariaArea.IsNullable = True
				colvarCargaHorariaArea.IsPrimaryKey = False
				colvarCargaHorariaArea.IsForeignKey = False
				colvarCargaHorariaArea.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaArea)

				' A nullable Int32, exposed the same way as CargaHorariaArea with its own HasValue
				' property.
				Dim colvarCargaHorariaUnidade As New TableSchema.TableColumn(schema)
				colvarCargaHorariaUnidade.ColumnName = "CargaHorariaUnidade"
				colvarCargaHorariaUnidade.DataType = DbType.Int32
				colvarCargaHorariaUnidade.MaxLength = 0
				colvarCargaHorariaUnidade.AutoIncrement = False
				colvarCargaHorariaUnidade.IsNullable = True
				colvarCargaHorariaUnidade.IsPrimaryKey = False
				colvarCargaHorariaUnidade.IsForeignKey = False
				colvarCargaHorariaUnidade.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaUnidade)

				Dim colvarCodigoArea As New TableSchema.TableColumn(schema)
				colvarCodigoArea.ColumnName = "CodigoArea"
				colvarCodigoArea.DataType = DbType.String
				colvarCodigoArea.MaxLength = 0
				colvarCodigoArea.AutoIncrement = False
				colvarCodigoArea.IsNullable = True
				colvarCodigoArea.IsPrimaryKey = False
				colvarCodigoArea.IsForeignKey = False
				colvarCodigoArea.IsReadOnly = False
				schema.Columns.Add(colvarCodigoArea)

				Dim colvarCodigoReferencia As New TableSchema.TableColumn(schema)
				colvarCodigoReferencia.ColumnName = "CodigoReferencia"
				colvarCodigoReferencia.DataType = DbType.String
				colvarCodigoReferencia.MaxLength = 0
				colvarCodigoReferencia.AutoIncrement = False
				colvarCodigoReferencia.IsNullable = True
				colvarCodigoReferencia.IsPrimaryKey = False
				colvarCodigoReferencia.IsForeignKey = False
				colvarCodigoReferencia.IsReadOnly = False
				schema.Columns.Add(colvarCodigoReferencia)

				Dim colvarCodigoUFCD As New TableSchema.TableColumn(schema)
				colvarCodigoUFCD.ColumnName = "CodigoUFCD"
				colvarCodigoUFCD.DataType = DbType.String
				colvarCodigoUFCD.MaxLength = 0
				colvarCodigoUFCD.AutoIncrement = False
				colvarCodigoUFCD.IsNullable = True
				colvarCodigoUFCD.IsPrimaryKey = False
				colvarCodigoUFCD.IsForeignKey = False
				colvarCodigoUFCD.IsReadOnly = False
				schema.Columns.Add(colvarCodigoUFCD)

				Dim colvarComponente As New TableSchema.TableColumn(schema)
				colvarComponente.ColumnName = "Componente"
				colvarComponente.DataType = DbType.String
				colvarComponente.MaxLength = 0
				colvarComponente.AutoIncrement = False
				colvarComponente.IsNullable = True
				colvarComponente.IsPrimaryKey = False
				colvarComponente.IsForeignKey = False
				colvarComponente.IsReadOnly = False
				schema.Columns.Add(colvarComponente)

				Dim colvarNivel As New TableSchema.TableColumn(schema)
				colvarNivel.ColumnName = "Nivel"
				colvarNivel.DataType = DbType.String
				colvarNivel.MaxLength = 0
				colvarNivel.AutoIncrement = False
				colvarNivel.IsNullable = True
				colvarNivel.IsPrimaryKey = False
				colvarNivel.IsForeignKey = False
				colvarNivel.IsReadOnly = False
				schema.Columns.Add(colvarNivel)

				' The only Decimal column. It is nullable, and the PontosDeCredito property
				' returns 0 when it is null.
				Dim colvarPontosDeCredito As New TableSchema.TableColumn(schema)
				colvarPontosDeCredito.ColumnName = "PontosDeCredito"
				colvarPontosDeCredito.DataType = DbType.Decimal
				colvarPontosDeCredito.MaxLength = 0
				colvarPontosDeCredito.AutoIncrement = False
				colvarPontosDeCredito.IsNullable = True
				colvarPontosDeCredito.IsPrimaryKey = False
				colvarPontosDeCredito.IsForeignKey = False
				colvarPontosDeCredito.IsReadOnly = False
				schema.Columns.Add(colvarPontosDeCredito)

				Dim colvarReferencial As New TableSchema.TableColumn(schema)
				colvarReferencial.ColumnName = "Referencial"
				colvarReferencial.DataType = DbType.String
				colvarReferencial.MaxLength = 0
				colvarReferencial.AutoIncrement = False
				colvarReferencial.IsNullable = True
				colvarReferencial.IsPrimaryKey = False
				colvarReferencial.IsForeignKey = False
				colvarReferencial.IsReadOnly = False
				schema.Columns.Add(colvarReferencial)

				Dim colvarSigla As New TableSchema.TableColumn(schema)
				colvarSigla.ColumnName = "Sigla"
				colvarSigla.DataType = DbType.String
				colvarSigla.MaxLength = 0
				colvarSigla.AutoIncrement = False
				colvarSigla.IsNullable = True
				colvarSigla.IsPrimaryKey = False
				colvarSigla.IsForeignKey = False
				colvarSigla.IsReadOnly = False
				schema.Columns.Add(colvarSigla)

				Dim colvarUc As New TableSchema.TableColumn(schema)
				colvarUc.ColumnName = "Uc"
				colvarUc.DataType = DbType.String
				colvarUc.MaxLength = 0
				colvarUc.AutoIncrement = False
				colvarUc.IsNullable = True
				colvarUc.IsPrimaryKey = False
				colvarUc.IsForeignKey = False
				colvarUc.IsReadOnly = False
				schema.Columns.Add(colvarUc)

				' The last of the fourteen columns, so it sits at index 13 in Schema.Columns.
				Dim colvarUfcd As New TableSchema.TableColumn(schema)
				colvarUfcd.ColumnName = "Ufcd"
				colvarUfcd.DataType = DbType.String
				colvarUfcd.MaxLength = 0
				colvarUfcd.AutoIncrement = False
				colvarUfcd.IsNullable = True
				colvarUfcd.IsPrimaryKey = False
				colvarUfcd.IsForeignKey = False
				colvarUfcd.IsReadOnly = False
				schema.Columns.Add(colvarUfcd)

				' Assigning BaseSchema here stops the Schema property from building the schema
				' again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("Cursos_UFCD", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over Cursos_UFCD, building the schema first if it has not been built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute and property use Pk_Curso_Ufcd. The Columns constant supplies the
		''' database name PK_Curso_Ufcd.
		''' </summary>
		<XmlAttribute("Pk_Curso_Ufcd")> _
		Public Property Pk_Curso_Ufcd() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Curso_Ufcd)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Curso_Ufcd, value)
			End Set
		End Property

		''' <summary>
		''' Strings are passed straight through GetColumnValue and SetColumnValue, with no
		''' placeholder for null and no HasValue companion.
		''' </summary>
		<XmlAttribute("Area")> _
		Public Property Area() As String
			Get
				Return GetColumnValue(Of String)(Columns.Area)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Area, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so a stored 0 and a null are the same to callers of this property.
		''' CargaHorariaAreaHasValue gives the real state.
		''' </summary>
		<XmlAttribute("CargaHorariaArea")> _
		Public Property CargaHorariaArea() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaArea)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHorariaArea, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized XML, so only the 0 from CargaHorariaArea is
		''' written for a null column.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaAreaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaArea) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to null. True writes 0 only when the column is null. For
				' example, a stored 40 stays 40 after this is set to True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaArea)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaArea, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaArea, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 rule as CargaHorariaArea, applied to CargaHorariaUnidade.
		''' </summary>
		<XmlAttribute("CargaHorariaUnidade")> _
		Public Property CargaHorariaUnidade() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaUnidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHorariaUnidade, value)
			End Set
		End Property

		''' <summary>
		''' Example: with CargaHorariaUnidade null, the value reads 0 and this reads False. Setting
		''' True stores 0. Setting False restores null.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaUnidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaUnidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHorariaUnidade)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaUnidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaUnidade, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through. Writes go to the column named "CodigoArea" in the schema.
		''' </summary>
		<XmlAttribute("CodigoArea")> _
		Public Property CodigoArea() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoArea)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoArea, value)
			End Set
		End Property

		<XmlAttribute("CodigoReferencia")> _
		Public Property CodigoReferencia() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoReferencia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoReferencia, value)
			End Set
		End Property

		<XmlAttribute("CodigoUFCD")> _
		Public Property CodigoUFCD() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoUFCD)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoUFCD, value)
			End Set
		End Property

		<XmlAttribute("Componente")> _
		Public Property Componente() As String
			Get
				Return GetColumnValue(Of String)(Columns.Componente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Componente, value)
			End Set
		End Property

		<XmlAttribute("Nivel")> _
		Public Property Nivel() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nivel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nivel, value)
			End Set
		End Property

		''' <summary>
		''' A null PontosDeCredito reads as 0 (Decimal zero). Use PontosDeCreditoHasValue to tell
		''' null from a stored zero.
		''' </summary>
		<XmlAttribute("PontosDeCredito")> _
		Public Property PontosDeCredito() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PontosDeCredito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PontosDeCredito, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether PontosDeCredito is non-null. Being XmlIgnore, it is not part of
		''' serialized XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property PontosDeCreditoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PontosDeCredito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True stores Decimal 0 only if the column is null, so an
				' existing value such as 2.5 is kept.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PontosDeCredito)
				If Not value Then
					SetColumnValue(Columns.PontosDeCredito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PontosDeCredito, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through for the Referencial column.
		''' </summary>
		<XmlAttribute("Referencial")> _
		Public Property Referencial() As String
			Get
				Return GetColumnValue(Of String)(Columns.Referencial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Referencial, value)
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property

		<XmlAttribute("Uc")> _
		Public Property Uc() As String
			Get
				Return GetColumnValue(Of String)(Columns.Uc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Uc, value)
			End Set
		End Property

		''' <summary>
		''' The last property follows the same pattern as the other strings and maps to the column
		''' named "Ufcd".
		''' </summary>
		<XmlAttribute("Ufcd")> _
		Public Property Ufcd() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ufcd)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ufcd, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key only because PK_Curso_Ufcd is the first column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_Curso_UfcdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' CargaHorariaArea is the third column added, so its index is 2.
		''' </summary>
		Public Shared ReadOnly Property CargaHorariaAreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaUnidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoAreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoReferenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoUFCDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ComponenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' PontosDeCredito is the tenth column added, which gives index 9.
		''' </summary>
		Public Shared ReadOnly Property PontosDeCreditoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ReferencialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Uc is the thirteenth column added, so it sits at index 12.
		''' </summary>
		Public Shared ReadOnly Property UcColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the last one, matching the fourteenth and final Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property UfcdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the fourteen column names used by the property accessors and LoadByParam. They
		''' must match the ColumnName values set in GetTableSchema, for example "PK_Curso_Ufcd". x
		''' exists only because a Visual Basic structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Curso_Ufcd As String = "PK_Curso_Ufcd"
			Public Shared Area As String = "Area"
			Public Shared CargaHorariaArea As String = "CargaHorariaArea"
			Public Shared CargaHorariaUnidade As String = "CargaHorariaUnidade"
			Public Shared CodigoArea As String = "CodigoArea"
			Public Shared CodigoReferencia As String = "CodigoReferencia"
			Public Shared CodigoUFCD As String = "CodigoUFCD"
			Public Shared Componente As String = "Componente"
			Public Shared Nivel As String = "Nivel"
			Public Shared PontosDeCredito As String = "PontosDeCredito"
			Public Shared Referencial As String = "Referencial"
			Public Shared Sigla As String = "Sigla"
			Public Shared Uc As String = "Uc"
			Public Shared Ufcd As String = "Ufcd"
		End Structure
#End Region
	End Class
End Namespace
