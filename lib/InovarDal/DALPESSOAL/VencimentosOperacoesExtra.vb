Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosOperacoesExtras table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosOperacoesExtra
		Inherits ActiveRecord(Of VencimentosOperacoesExtra)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema, applies SetDefaults, then MarkNew flags the object as an
		''' unsaved record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips every defaults step, so columns start unset; True calls
		''' ForceDefaults instead of SetDefaults.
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
		''' keyID is compared with the auto-increment PK_VencimentosOperacoesExtra column when the
		''' row is loaded.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column, given its name from Columns and the value to match.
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
		''' Shared members reach the schema through this property, which builds it first if
		''' BaseSchema is still Nothing.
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
			' The column definitions are built only once, while IsSchemaInitialized is False;
			' BaseSchema then holds them and the same table is registered with the
			' SubSonicProviderPessoal provider.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosOperacoesExtras", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				' Second column added, read as Columns(1) by Fk_PessoalColumn.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				' Ano is third (Columns(2)) and, like every non-key column here, nullable, which
				' is why its property pairs with AnoHasValue.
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

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				' Ff is fifth, index 4, declared as a nullable 32-bit integer.
				Dim colvarFf As New TableSchema.TableColumn(schema)
				colvarFf.ColumnName = "Ff"
				colvarFf.DataType = DbType.Int32
				colvarFf.MaxLength = 0
				colvarFf.AutoIncrement = False
				colvarFf.IsNullable = True
				colvarFf.IsPrimaryKey = False
				colvarFf.IsForeignKey = False
				colvarFf.IsReadOnly = False
				schema.Columns.Add(colvarFf)

				' Descricao is the only string column and is sixth, index 5.
				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' The key is added last, so it sits at index 6; any new column added before it
				' moves this index.
				Dim colvarPk_VencimentosOperacoesExtra As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosOperacoesExtra.ColumnName = "PK_VencimentosOperacoesExtra"
				colvarPk_VencimentosOperacoesExtra.DataType = DbType.Int32
				colvarPk_VencimentosOperacoesExtra.MaxLength = 0
				colvarPk_VencimentosOperacoesExtra.AutoIncrement = True
				colvarPk_VencimentosOperacoesExtra.IsNullable = False
				colvarPk_VencimentosOperacoesExtra.IsPrimaryKey = True
				colvarPk_VencimentosOperacoesExtra.IsForeignKey = False
				colvarPk_VencimentosOperacoesExtra.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosOperacoesExtra)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosOperacoesExtras", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				' Null reads as 0; a caller that must tell null from a stored 0 should read
				' Fk_VencimentoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to null; True on a null column writes 0; True on an
				' existing value such as 12 keeps 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' Fk_Pessoal follows the same pattern: a database null is returned as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Fk_PessoalHasValue = True only fills a null with 0 and never overwrites an
				' existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' A null Ano comes back as 0, e.g. a row whose Ano was never set returns 0 here.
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

		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting AnoHasValue to False after Ano = 2 turns the column back to null;
				' setting it to True on that null then gives 0, not 2.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				' Mes uses the same null-to-0 reading, so 0 is also what an unset Mes returns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null Mes stores 0, False clears it to null, and True on an existing
				' Mes leaves it as it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ff")> _
		Public Property Ff() As Integer
			Get
				' A null Ff is reported as 0 by this getter.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ff)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ff, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FfHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ff) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears Ff to null; True only writes 0 when Ff is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ff)
				If Not value Then
					SetColumnValue(Columns.Ff, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ff, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				' Read as String, so this property has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Pk_VencimentosOperacoesExtra")> _
		Public Property Pk_VencimentosOperacoesExtra() As Integer
			Get
				' The auto-increment, non-nullable key is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosOperacoesExtra)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosOperacoesExtra, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				' These indexed accessors rely on the column order in GetTableSchema:
				' Fk_Vencimento 0, Fk_Pessoal 1, Ano 2, Mes 3, Ff 4, Descricao 5, key 6.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FfColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosOperacoesExtraColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the primary key only while it remains the last column added.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member; the shared
			''' strings give the column names used by every property accessor.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared Ff As String = "Ff"
			Public Shared Descricao As String = "Descricao"
			Public Shared Pk_VencimentosOperacoesExtra As String = "PK_VencimentosOperacoesExtra"
		End Structure
#End Region
	End Class
End Namespace
