Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the Escaloes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Escalo
		Inherits ActiveRecord(Of Escalo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved Escalo. It builds or reuses the schema, applies SetDefaults, and
		''' then calls MarkNew so that saving inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults takes the column defaults from the
		''' database in place of SetDefaults. When it is False, neither default step runs.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and parameter constructors so that all three apply the
		''' same defaults before marking or loading.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_Escaloes equals keyID, once the schema is ready.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from Columns, such as Columns.IDGrupoEscalao, so
		''' the database spelling matches.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor and by Schema, so the table definition exists
		''' before anything reads it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the definition on demand when BaseSchema is Nothing. This lets shared members
		''' such as IndiceColumn or CreateQuery be used without an instance.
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
			' Skipped once IsSchemaInitialized reports True, so the column list is created once
			' and then reused.
			If Not IsSchemaInitialized Then
				' Describes table Escaloes in schema dbo, reached through the
				' SubSonicProviderPessoal data source.
				Dim schema As New TableSchema.Table("Escaloes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The add order fixes the positions that the typed column properties rely on. The
				' order is Indice 0, Vencimento 1, Escalao 2, IDGrupoEscalao 3, PK_Escaloes 4,
				' PosicaoRemuneratoria 5, Anos 6 and Adicional 7. Moving one column shifts the
				' indices of all the columns after it.
				Dim colvarIndice As New TableSchema.TableColumn(schema)
				colvarIndice.ColumnName = "Indice"
				' Indice and Vencimento are stored as Double, so their properties below expose
				' Double values and return 0 for NULL.
				colvarIndice.DataType = DbType.Double
				colvarIndice.MaxLength = 0
				colvarIndice.AutoIncrement = False
				colvarIndice.IsNullable = True
				colvarIndice.IsPrimaryKey = False
				colvarIndice.IsForeignKey = False
				colvarIndice.IsReadOnly = False
				schema.Columns.Add(colvarIndice)

				Dim colvarVencimento As New TableSchema.TableColumn(schema)
				colvarVencimento.ColumnName = "Vencimento"
				colvarVencimento.DataType = DbType.Double
				colvarVencimento.MaxLength = 0
				colvarVencimento.AutoIncrement = False
				colvarVencimento.IsNullable = True
				colvarVencimento.IsPrimaryKey = False
				colvarVencimento.IsForeignKey = False
				colvarVencimento.IsReadOnly = False
				schema.Columns.Add(colvarVencimento)

				Dim colvarEscalao As New TableSchema.TableColumn(schema)
				colvarEscalao.ColumnName = "Escalao"
				colvarEscalao.DataType = DbType.String
				colvarEscalao.MaxLength = 0
				colvarEscalao.AutoIncrement = False
				colvarEscalao.IsNullable = True
				colvarEscalao.IsPrimaryKey = False
				colvarEscalao.IsForeignKey = False
				colvarEscalao.IsReadOnly = False
				schema.Columns.Add(colvarEscalao)

				Dim colvarIDGrupoEscalao As New TableSchema.TableColumn(schema)
				colvarIDGrupoEscalao.ColumnName = "IDGrupoEscalao"
				colvarIDGrupoEscalao.DataType = DbType.Int32
				colvarIDGrupoEscalao.MaxLength = 0
				colvarIDGrupoEscalao.AutoIncrement = False
				colvarIDGrupoEscalao.IsNullable = True
				colvarIDGrupoEscalao.IsPrimaryKey = False
				colvarIDGrupoEscalao.IsForeignKey = False
				colvarIDGrupoEscalao.IsReadOnly = False
				schema.Columns.Add(colvarIDGrupoEscalao)

				' This is the primary key. It is non-nullable and AutoIncrement, so the database
				' supplies it when a new row is inserted.
				Dim colvarPk_Escaloes As New TableSchema.TableColumn(schema)
				colvarPk_Escaloes.ColumnName = "PK_Escaloes"
				colvarPk_Escaloes.DataType = DbType.Int32
				colvarPk_Escaloes.MaxLength = 0
				colvarPk_Escaloes.AutoIncrement = True
				colvarPk_Escaloes.IsNullable = False
				colvarPk_Escaloes.IsPrimaryKey = True
				colvarPk_Escaloes.IsForeignKey = False
				colvarPk_Escaloes.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escaloes)

				Dim colvarPosicaoRemuneratoria As New TableSchema.TableColumn(schema)
				colvarPosicaoRemuneratoria.ColumnName = "PosicaoRemuneratoria"
				colvarPosicaoRemuneratoria.DataType = DbType.String
				colvarPosicaoRemuneratoria.MaxLength = 0
				colvarPosicaoRemuneratoria.AutoIncrement = False
				colvarPosicaoRemuneratoria.IsNullable = True
				colvarPosicaoRemuneratoria.IsPrimaryKey = False
				colvarPosicaoRemuneratoria.IsForeignKey = False
				colvarPosicaoRemuneratoria.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoRemuneratoria)

				' Anos is declared as a string column rather than a number, so the Anos property
				' returns a String.
				Dim colvarAnos As New TableSchema.TableColumn(schema)
				colvarAnos.ColumnName = "Anos"
				colvarAnos.DataType = DbType.String
				colvarAnos.MaxLength = 0
				colvarAnos.AutoIncrement = False
				colvarAnos.IsNullable = True
				colvarAnos.IsPrimaryKey = False
				colvarAnos.IsForeignKey = False
				colvarAnos.IsReadOnly = False
				schema.Columns.Add(colvarAnos)

				Dim colvarAdicional As New TableSchema.TableColumn(schema)
				colvarAdicional.ColumnName = "Adicional"
				colvarAdicional.DataType = DbType.Boolean
				colvarAdicional.MaxLength = 0
				colvarAdicional.AutoIncrement = False
				colvarAdicional.IsNullable = True
				colvarAdicional.IsPrimaryKey = False
				colvarAdicional.IsForeignKey = False
				colvarAdicional.IsReadOnly = False
				schema.Columns.Add(colvarAdicional)

				' Storing BaseSchema satisfies the Schema property's check. AddSchema registers
				' the table with the provider under its name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("Escaloes", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query on Escaloes. Using Schema ensures the definition exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' NULL reads as 0, which cannot be told apart from a stored 0 without IndiceHasValue.
		''' </summary>
		<XmlAttribute("Indice")> _
		Public Property Indice() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Indice, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only if the column is currently NULL;
		''' otherwise the existing value stays. For example, with Indice NULL, setting
		''' IndiceHasValue = True gives Indice 0 and IndiceHasValue True, while with Indice 2.5 it
		''' leaves 2.5 untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property IndiceHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Indice) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Indice)
				If Not value Then
					SetColumnValue(Columns.Indice, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Indice, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as Indice, with VencimentoHasValue as its flag.
		''' </summary>
		<XmlAttribute("Vencimento")> _
		Public Property Vencimento() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Vencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Vencimento)
				If Not value Then
					SetColumnValue(Columns.Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Vencimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Escalao")> _
		Public Property Escalao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Escalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escalao, value)
			End Set
		End Property

		''' <summary>
		''' NULL maps to 0. IDGrupoEscalaoHasValue distinguishes an unset value from a stored 0.
		''' </summary>
		<XmlAttribute("IDGrupoEscalao")> _
		Public Property IDGrupoEscalao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDGrupoEscalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDGrupoEscalao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property IDGrupoEscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDGrupoEscalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDGrupoEscalao)
				If Not value Then
					SetColumnValue(Columns.IDGrupoEscalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDGrupoEscalao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer because the key column cannot be NULL.
		''' </summary>
		<XmlAttribute("Pk_Escaloes")> _
		Public Property Pk_Escaloes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Escaloes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escaloes, value)
			End Set
		End Property

		<XmlAttribute("PosicaoRemuneratoria")> _
		Public Property PosicaoRemuneratoria() As String
			Get
				Return GetColumnValue(Of String)(Columns.PosicaoRemuneratoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PosicaoRemuneratoria, value)
			End Set
		End Property

		<XmlAttribute("Anos")> _
		Public Property Anos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Anos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Anos, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. AdicionalHasValue tells an unset flag apart from a stored False.
		''' </summary>
		<XmlAttribute("Adicional")> _
		Public Property Adicional() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Adicional)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Adicional, value)
			End Set
		End Property

		''' <summary>
		''' Switching the flag on for a NULL column stores False; switching it off writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AdicionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Adicional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Adicional)
				If Not value Then
					SetColumnValue(Columns.Adicional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Adicional, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns position 0 of the schema's column list, which is Indice. Each typed column
		''' property below must match the add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property IndiceColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property IDGrupoEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Position 4 is the key, the fifth column added, after IDGrupoEscalao.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscaloesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PosicaoRemuneratoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property AnosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Position 7 is Adicional, the last of the eight columns.
		''' </summary>
		Public Shared ReadOnly Property AdicionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name constants used by the property accessors. The field x exists only
		''' because a Visual Basic structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Indice As String = "Indice"
			Public Shared Vencimento As String = "Vencimento"
			Public Shared Escalao As String = "Escalao"
			Public Shared IDGrupoEscalao As String = "IDGrupoEscalao"
			''' <summary>
			''' The database spelling uses an uppercase PK, unlike the property name.
			''' </summary>
			Public Shared Pk_Escaloes As String = "PK_Escaloes"
			Public Shared PosicaoRemuneratoria As String = "PosicaoRemuneratoria"
			Public Shared Anos As String = "Anos"
			Public Shared Adicional As String = "Adicional"
		End Structure
#End Region
	End Class
End Namespace
