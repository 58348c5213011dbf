Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalEstagios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalEstagio
		Inherits ActiveRecord(Of PessoalEstagio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record to insert. The schema is built first so SetDefaults can resolve
		''' columns. MarkNew then flags the instance so a later save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With useDatabaseDefaults False no default step runs; with True the
		''' base class ForceDefaults runs. The record is marked new in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the constructors that apply defaults, always run after
		''' SetSQLProps.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value. MarkNew is not called, so the record's state
		''' comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one named column. Names from the Columns structure match the schema text
		''' exactly, for example Columns.Fk_Pessoal holds "FK_Pessoal".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor. It is shared, so the schema it prepares serves the
		''' whole class.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so shared members such as CreateQuery and the typed columns
		''' work before any instance exists.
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
		''' Runs its body only while IsSchemaInitialized is False, so the metadata is built once.
		''' Eight columns are added in a fixed order, and that order fixes the positions 0 to 7 used
		''' by the typed column properties further down.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalEstagios", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				Dim colvarTipoEstagio As New TableSchema.TableColumn(schema)
				colvarTipoEstagio.ColumnName = "TipoEstagio"
				colvarTipoEstagio.DataType = DbType.Int32
				colvarTipoEstagio.MaxLength = 0
				colvarTipoEstagio.AutoIncrement = False
				colvarTipoEstagio.IsNullable = True
				colvarTipoEstagio.IsPrimaryKey = False
				colvarTipoEstagio.IsForeignKey = False
				colvarTipoEstagio.IsReadOnly = False
				schema.Columns.Add(colvarTipoEstagio)

				' Text column with MaxLength 0, as for the other two text columns, Classificacao
				' and Entidade.
				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarDataConclusao As New TableSchema.TableColumn(schema)
				colvarDataConclusao.ColumnName = "DataConclusao"
				colvarDataConclusao.DataType = DbType.DateTime
				colvarDataConclusao.MaxLength = 0
				colvarDataConclusao.AutoIncrement = False
				colvarDataConclusao.IsNullable = True
				colvarDataConclusao.IsPrimaryKey = False
				colvarDataConclusao.IsForeignKey = False
				colvarDataConclusao.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusao)

				Dim colvarDataDR As New TableSchema.TableColumn(schema)
				colvarDataDR.ColumnName = "DataDR"
				colvarDataDR.DataType = DbType.DateTime
				colvarDataDR.MaxLength = 0
				colvarDataDR.AutoIncrement = False
				colvarDataDR.IsNullable = True
				colvarDataDR.IsPrimaryKey = False
				colvarDataDR.IsForeignKey = False
				colvarDataDR.IsReadOnly = False
				schema.Columns.Add(colvarDataDR)

				Dim colvarClassificacao As New TableSchema.TableColumn(schema)
				colvarClassificacao.ColumnName = "Classificacao"
				colvarClassificacao.DataType = DbType.String
				colvarClassificacao.MaxLength = 0
				colvarClassificacao.AutoIncrement = False
				colvarClassificacao.IsNullable = True
				colvarClassificacao.IsPrimaryKey = False
				colvarClassificacao.IsForeignKey = False
				colvarClassificacao.IsReadOnly = False
				schema.Columns.Add(colvarClassificacao)

				Dim colvarEntidade As New TableSchema.TableColumn(schema)
				colvarEntidade.ColumnName = "Entidade"
				colvarEntidade.DataType = DbType.String
				colvarEntidade.MaxLength = 0
				colvarEntidade.AutoIncrement = False
				colvarEntidade.IsNullable = True
				colvarEntidade.IsPrimaryKey = False
				colvarEntidade.IsForeignKey = False
				colvarEntidade.IsReadOnly = False
				schema.Columns.Add(colvarEntidade)

				' Added last, so it sits at position 7. It is the only non-nullable column, an
				' auto-increment primary key assigned by the database.
				Dim colvarPk_PessoalEstagio As New TableSchema.TableColumn(schema)
				colvarPk_PessoalEstagio.ColumnName = "PK_PessoalEstagio"
				colvarPk_PessoalEstagio.DataType = DbType.Int32
				colvarPk_PessoalEstagio.MaxLength = 0
				colvarPk_PessoalEstagio.AutoIncrement = True
				colvarPk_PessoalEstagio.IsNullable = False
				colvarPk_PessoalEstagio.IsPrimaryKey = True
				colvarPk_PessoalEstagio.IsForeignKey = False
				colvarPk_PessoalEstagio.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalEstagio)

				' Stores the schema for the base class and registers it with the named provider
				' under the table name PessoalEstagios.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalEstagios", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over PessoalEstagios, going through Schema so the metadata exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads a null column as 0, so a missing value and a stored 0 look the same here;
		''' Fk_PessoalHasValue separates them.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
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

		''' <summary>
		''' Not serialized. False writes null. True on a null column writes 0. True on an existing
		''' value changes nothing. Example: with a stored 7, setting True keeps 7; setting False
		''' makes Fk_Pessoal read 0 and this flag read False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, as with Fk_Pessoal.
		''' </summary>
		<XmlAttribute("TipoEstagio")> _
		Public Property TipoEstagio() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEstagio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEstagio, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as Fk_PessoalHasValue: False clears to null, and True fills a null with 0 but
		''' leaves an existing value alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoEstagioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEstagio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEstagio)
				If Not value Then
					SetColumnValue(Columns.TipoEstagio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoEstagio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns the column value as stored, with no fallback substitute, unlike the integer and
		''' date properties of this class.
		''' </summary>
		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' A null date reads as 1 January 1900, so callers cannot tell a null from a stored
		''' 1900-01-01 without DataConclusaoHasValue.
		''' </summary>
		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null. True on a null column writes 1 January 1900, the same date the
		''' getter already reports for null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1 January 1900 fallback for null as DataConclusao.
		''' </summary>
		<XmlAttribute("DataDR")> _
		Public Property DataDR() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDR)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDR, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill rules as DataConclusaoHasValue, filling a null with 1 January 1900.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDR)
				If Not value Then
					SetColumnValue(Columns.DataDR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDR, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Text column returned as stored, with no fallback applied.
		''' </summary>
		<XmlAttribute("Classificacao")> _
		Public Property Classificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Classificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Classificacao, value)
			End Set
		End Property

		''' <summary>
		''' Text column returned as stored, with no fallback applied.
		''' </summary>
		<XmlAttribute("Entidade")> _
		Public Property Entidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade, value)
			End Set
		End Property

		''' <summary>
		''' Plain Integer read with no null fallback, matching the non-nullable key. The XML
		''' attribute name differs in case from the database column PK_PessoalEstagio.
		''' </summary>
		<XmlAttribute("Pk_PessoalEstagio")> _
		Public Property Pk_PessoalEstagio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalEstagio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalEstagio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 holds FK_Pessoal only while it stays the first column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoEstagioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2 is Designacao because it is the third Add in GetTableSchema; moving an Add
		''' there changes this result.
		''' </summary>
		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataDRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ClassificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EntidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Position 7 is the primary key, the last of the eight columns added.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalEstagioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used with GetColumnValue, SetColumnValue and LoadByParam. Each must
		''' equal a ColumnName from GetTableSchema, including case, for example "FK_Pessoal" and
		''' "PK_PessoalEstagio".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared TipoEstagio As String = "TipoEstagio"
			Public Shared Designacao As String = "Designacao"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared DataDR As String = "DataDR"
			Public Shared Classificacao As String = "Classificacao"
			Public Shared Entidade As String = "Entidade"
			Public Shared Pk_PessoalEstagio As String = "PK_PessoalEstagio"
		End Structure
#End Region
	End Class
End Namespace
