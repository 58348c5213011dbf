Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_FolhaCofreMovimento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FolhaCofreMovimento
		Inherits ActiveRecord(Of FolhaCofreMovimento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record: the schema is ensured first, then the ordinary column defaults
		''' are applied, and MarkNew flags the instance as not yet stored, unlike the two loading
		''' constructors below, which never call MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False no defaults are applied at all, because
		''' InitSetDefaults is not called on either branch; when True, ForceDefaults runs in place
		''' of SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper over the inherited SetDefaults, shared by the three constructors that want
		''' ordinary defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value; the new-or-loaded state of the record is
		''' left to LoadByKey, since MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column; pass a name from the Columns structure so it matches a
		''' ColumnName registered in GetTableSchema, for example Columns.NumDoc.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the table description exists before defaults are
		''' applied or a row is loaded; GetTableSchema does its work only while IsSchemaInitialized
		''' is false.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing, so CreateQuery and
		''' the typed column properties work even before any instance has been constructed.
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
		''' Describes the table column by column, stores the result in BaseSchema and registers it
		''' with the provider. The order of the Columns.Add calls fixes the positions read by the
		''' typed column properties, so inserting or reordering a column here shifts every later
		''' index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name given here must match the ones passed to
				' AddSchema at the end of this method.
				Dim schema As New TableSchema.Table("F_FolhaCofreMovimento", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FolhaCofreMovimento As New TableSchema.TableColumn(schema)
				colvarPk_FolhaCofreMovimento.ColumnName = "PK_FolhaCofreMovimento"
				colvarPk_FolhaCofreMovimento.DataType = DbType.Int32
				colvarPk_FolhaCofreMovimento.MaxLength = 0
				' The key is auto-incremented and not nullable, which is why its property reads a
				' plain Integer and has no HasValue companion.
				colvarPk_FolhaCofreMovimento.AutoIncrement = True
				colvarPk_FolhaCofreMovimento.IsNullable = False
				colvarPk_FolhaCofreMovimento.IsPrimaryKey = True
				colvarPk_FolhaCofreMovimento.IsForeignKey = False
				colvarPk_FolhaCofreMovimento.IsReadOnly = False
				schema.Columns.Add(colvarPk_FolhaCofreMovimento)

				Dim colvarDataMovimento As New TableSchema.TableColumn(schema)
				colvarDataMovimento.ColumnName = "DataMovimento"
				colvarDataMovimento.DataType = DbType.DateTime
				colvarDataMovimento.MaxLength = 0
				colvarDataMovimento.AutoIncrement = False
				colvarDataMovimento.IsNullable = True
				colvarDataMovimento.IsPrimaryKey = False
				colvarDataMovimento.IsForeignKey = False
				colvarDataMovimento.IsReadOnly = False
				schema.Columns.Add(colvarDataMovimento)

				Dim colvarDescricaoMovimento As New TableSchema.TableColumn(schema)
				colvarDescricaoMovimento.ColumnName = "DescricaoMovimento"
				colvarDescricaoMovimento.DataType = DbType.String
				' MaxLength is 0 on every column of this table, the string columns included.
				colvarDescricaoMovimento.MaxLength = 0
				colvarDescricaoMovimento.AutoIncrement = False
				colvarDescricaoMovimento.IsNullable = True
				colvarDescricaoMovimento.IsPrimaryKey = False
				colvarDescricaoMovimento.IsForeignKey = False
				colvarDescricaoMovimento.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoMovimento)

				' Nullable foreign key; a row with no reference reads as 0 through
				' Fk_FolhaCofreMovimento.
				Dim colvarFk_FolhaCofreMovimento As New TableSchema.TableColumn(schema)
				colvarFk_FolhaCofreMovimento.ColumnName = "FK_FolhaCofreMovimento"
				colvarFk_FolhaCofreMovimento.DataType = DbType.Int32
				colvarFk_FolhaCofreMovimento.MaxLength = 0
				colvarFk_FolhaCofreMovimento.AutoIncrement = False
				colvarFk_FolhaCofreMovimento.IsNullable = True
				colvarFk_FolhaCofreMovimento.IsPrimaryKey = False
				colvarFk_FolhaCofreMovimento.IsForeignKey = True
				colvarFk_FolhaCofreMovimento.IsReadOnly = False
				' This foreign key points back at F_FolhaCofreMovimento itself, so a movement row
				' can reference another row of the same table.
				colvarFk_FolhaCofreMovimento.ForeignKeyTableName = "F_FolhaCofreMovimento"
				schema.Columns.Add(colvarFk_FolhaCofreMovimento)

				Dim colvarFk_FolhaCofrePrincipal As New TableSchema.TableColumn(schema)
				colvarFk_FolhaCofrePrincipal.ColumnName = "FK_FolhaCofrePrincipal"
				colvarFk_FolhaCofrePrincipal.DataType = DbType.Int32
				colvarFk_FolhaCofrePrincipal.MaxLength = 0
				colvarFk_FolhaCofrePrincipal.AutoIncrement = False
				colvarFk_FolhaCofrePrincipal.IsNullable = True
				colvarFk_FolhaCofrePrincipal.IsPrimaryKey = False
				colvarFk_FolhaCofrePrincipal.IsForeignKey = True
				colvarFk_FolhaCofrePrincipal.IsReadOnly = False
				' Links each movement to a row of F_FolhaCofrePrincipal, the table described by
				' the FolhaCofrePrincipal class in this namespace.
				colvarFk_FolhaCofrePrincipal.ForeignKeyTableName = "F_FolhaCofrePrincipal"
				schema.Columns.Add(colvarFk_FolhaCofrePrincipal)

				Dim colvarFk_Sector As New TableSchema.TableColumn(schema)
				colvarFk_Sector.ColumnName = "FK_Sector"
				colvarFk_Sector.DataType = DbType.Int32
				colvarFk_Sector.MaxLength = 0
				colvarFk_Sector.AutoIncrement = False
				colvarFk_Sector.IsNullable = True
				colvarFk_Sector.IsPrimaryKey = False
				colvarFk_Sector.IsForeignKey = True
				colvarFk_Sector.IsReadOnly = False
				colvarFk_Sector.ForeignKeyTableName = "E_Sector"
				schema.Columns.Add(colvarFk_Sector)

				Dim colvarFk_TipoMovimentoFolhaCofre As New TableSchema.TableColumn(schema)
				colvarFk_TipoMovimentoFolhaCofre.ColumnName = "FK_TipoMovimentoFolhaCofre"
				colvarFk_TipoMovimentoFolhaCofre.DataType = DbType.Int32
				colvarFk_TipoMovimentoFolhaCofre.MaxLength = 0
				colvarFk_TipoMovimentoFolhaCofre.AutoIncrement = False
				colvarFk_TipoMovimentoFolhaCofre.IsNullable = True
				colvarFk_TipoMovimentoFolhaCofre.IsPrimaryKey = False
				colvarFk_TipoMovimentoFolhaCofre.IsForeignKey = True
				colvarFk_TipoMovimentoFolhaCofre.IsReadOnly = False
				colvarFk_TipoMovimentoFolhaCofre.ForeignKeyTableName = "S_TipoMovimentoFolhaCofre"
				schema.Columns.Add(colvarFk_TipoMovimentoFolhaCofre)

				Dim colvarMovimentoBancarioCredito As New TableSchema.TableColumn(schema)
				colvarMovimentoBancarioCredito.ColumnName = "MovimentoBancarioCredito"
				' This and the next three amount columns are nullable Decimal, each surfaced
				' through a property that reads NULL as 0 plus a HasValue companion.
				colvarMovimentoBancarioCredito.DataType = DbType.Decimal
				colvarMovimentoBancarioCredito.MaxLength = 0
				colvarMovimentoBancarioCredito.AutoIncrement = False
				colvarMovimentoBancarioCredito.IsNullable = True
				colvarMovimentoBancarioCredito.IsPrimaryKey = False
				colvarMovimentoBancarioCredito.IsForeignKey = False
				colvarMovimentoBancarioCredito.IsReadOnly = False
				schema.Columns.Add(colvarMovimentoBancarioCredito)

				Dim colvarMovimentoBancarioDebito As New TableSchema.TableColumn(schema)
				colvarMovimentoBancarioDebito.ColumnName = "MovimentoBancarioDebito"
				colvarMovimentoBancarioDebito.DataType = DbType.Decimal
				colvarMovimentoBancarioDebito.MaxLength = 0
				colvarMovimentoBancarioDebito.AutoIncrement = False
				colvarMovimentoBancarioDebito.IsNullable = True
				colvarMovimentoBancarioDebito.IsPrimaryKey = False
				colvarMovimentoBancarioDebito.IsForeignKey = False
				colvarMovimentoBancarioDebito.IsReadOnly = False
				schema.Columns.Add(colvarMovimentoBancarioDebito)

				Dim colvarNumDoc As New TableSchema.TableColumn(schema)
				colvarNumDoc.ColumnName = "NumDoc"
				colvarNumDoc.DataType = DbType.String
				colvarNumDoc.MaxLength = 0
				colvarNumDoc.AutoIncrement = False
				colvarNumDoc.IsNullable = True
				colvarNumDoc.IsPrimaryKey = False
				colvarNumDoc.IsForeignKey = False
				colvarNumDoc.IsReadOnly = False
				schema.Columns.Add(colvarNumDoc)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarReceitasDespesasCredito As New TableSchema.TableColumn(schema)
				colvarReceitasDespesasCredito.ColumnName = "ReceitasDespesasCredito"
				colvarReceitasDespesasCredito.DataType = DbType.Decimal
				colvarReceitasDespesasCredito.MaxLength = 0
				colvarReceitasDespesasCredito.AutoIncrement = False
				colvarReceitasDespesasCredito.IsNullable = True
				colvarReceitasDespesasCredito.IsPrimaryKey = False
				colvarReceitasDespesasCredito.IsForeignKey = False
				colvarReceitasDespesasCredito.IsReadOnly = False
				schema.Columns.Add(colvarReceitasDespesasCredito)

				Dim colvarReceitasDespesasDebito As New TableSchema.TableColumn(schema)
				colvarReceitasDespesasDebito.ColumnName = "ReceitasDespesasDebito"
				colvarReceitasDespesasDebito.DataType = DbType.Decimal
				colvarReceitasDespesasDebito.MaxLength = 0
				colvarReceitasDespesasDebito.AutoIncrement = False
				colvarReceitasDespesasDebito.IsNullable = True
				colvarReceitasDespesasDebito.IsPrimaryKey = False
				colvarReceitasDespesasDebito.IsForeignKey = False
				colvarReceitasDespesasDebito.IsReadOnly = False
				schema.Columns.Add(colvarReceitasDespesasDebito)

				' BaseSchema is a Shared member of the generic base, so each closed ActiveRecord
				' type keeps its own; it is assigned only after all thirteen columns are added.
				BaseSchema = schema
				' Registers the same table object with the provider under the table name used in
				' the constructor above.
				DataService.Providers("SubSonicProviderSase").AddSchema("F_FolhaCofreMovimento", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema guarantees the table is described before the
		''' query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is named "Pk_FolhaCofreMovimento" while the database column is
		''' "PK_FolhaCofreMovimento"; the two are matched only through Columns.
		''' </summary>
		<XmlAttribute("Pk_FolhaCofreMovimento")> _
		Public Property Pk_FolhaCofreMovimento() As Integer
			Get
				' Read as a plain Integer because the column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_FolhaCofreMovimento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FolhaCofreMovimento, value)
			End Set
		End Property

		<XmlAttribute("DataMovimento")> _
		Public Property DataMovimento() As DateTime
			Get
				' A NULL column reads as 1 January 1900, so a missing date and a stored 1900-01-01
				' look alike; DataMovimentoHasValue tells them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMovimento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' The setter always stores a real date; the column is cleared to NULL only by
				' setting DataMovimentoHasValue to False.
				SetColumnValue(Columns.DataMovimento, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialization, so a NULL date is written through
		''' DataMovimento as 1900-01-01 and read back as a stored date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataMovimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMovimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMovimento)
				' False writes NULL; True writes the 1900-01-01 placeholder only when the column
				' is currently NULL, so an existing date is kept unchanged.
				If Not value Then
					SetColumnValue(Columns.DataMovimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataMovimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoMovimento")> _
		Public Property DescricaoMovimento() As String
			Get
				' String columns pass the stored value straight through with no placeholder,
				' unlike the date and numeric properties.
				Return GetColumnValue(Of String)(Columns.DescricaoMovimento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoMovimento, value)
			End Set
		End Property

		<XmlAttribute("Fk_FolhaCofreMovimento")> _
		Public Property Fk_FolhaCofreMovimento() As Integer
			Get
				' NULL reads as 0, so an unset reference and a reference to key 0 are
				' indistinguishable here; check Fk_FolhaCofreMovimentoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FolhaCofreMovimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FolhaCofreMovimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				' True on a NULL column stores 0 and makes it non-null: afterwards
				' Fk_FolhaCofreMovimentoHasValue reads True and Fk_FolhaCofreMovimento reads 0.
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FolhaCofrePrincipal")> _
		Public Property Fk_FolhaCofrePrincipal() As Integer
			Get
				' Same NULL-to-0 mapping as the other foreign keys; a stored value is a
				' PK_FolhaCofrePrincipal key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofrePrincipal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FolhaCofrePrincipal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FolhaCofrePrincipalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofrePrincipal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofrePrincipal)
				' False clears the reference to NULL; True leaves an existing key untouched and
				' only fills a NULL with 0.
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaCofrePrincipal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FolhaCofrePrincipal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sector")> _
		Public Property Fk_Sector() As Integer
			Get
				' NULL reads as 0; Fk_SectorHasValue separates an absent sector from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sector, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SectorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				' Same clear-or-fill rule: False writes NULL, True writes 0 only over NULL.
				If Not value Then
					SetColumnValue(Columns.Fk_Sector, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sector, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoMovimentoFolhaCofre")> _
		Public Property Fk_TipoMovimentoFolhaCofre() As Integer
			Get
				' NULL reads as 0; check Fk_TipoMovimentoFolhaCofreHasValue before treating 0 as a
				' stored key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoMovimentoFolhaCofre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoMovimentoFolhaCofre, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoMovimentoFolhaCofreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoMovimentoFolhaCofre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoMovimentoFolhaCofre)
				' False writes NULL; True fills a NULL with 0 and keeps any stored key.
				If Not value Then
					SetColumnValue(Columns.Fk_TipoMovimentoFolhaCofre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoMovimentoFolhaCofre, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MovimentoBancarioCredito")> _
		Public Property MovimentoBancarioCredito() As Decimal
			Get
				' NULL reads as 0, so totals built from this getter count missing amounts as zero:
				' rows holding 10.50 and NULL sum to 10.50.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MovimentoBancarioCredito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				' Assigning 0 stores a real zero, after which MovimentoBancarioCreditoHasValue
				' reads True.
				SetColumnValue(Columns.MovimentoBancarioCredito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MovimentoBancarioCreditoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.MovimentoBancarioCredito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MovimentoBancarioCredito)
				' False writes NULL; True stores 0 only when the amount is NULL, keeping a stored
				' amount such as 10.50.
				If Not value Then
					SetColumnValue(Columns.MovimentoBancarioCredito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MovimentoBancarioCredito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MovimentoBancarioDebito")> _
		Public Property MovimentoBancarioDebito() As Decimal
			Get
				' Same NULL-to-0 reading as the credit amount above.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MovimentoBancarioDebito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.MovimentoBancarioDebito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MovimentoBancarioDebitoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.MovimentoBancarioDebito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.MovimentoBancarioDebito)
				' False writes NULL; True fills a NULL with 0 and leaves a stored amount as it is.
				If Not value Then
					SetColumnValue(Columns.MovimentoBancarioDebito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MovimentoBancarioDebito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumDoc")> _
		Public Property NumDoc() As String
			Get
				' Returned as stored, with no placeholder substitution.
				Return GetColumnValue(Of String)(Columns.NumDoc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumDoc, value)
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				' Returned as stored, with no placeholder substitution.
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("ReceitasDespesasCredito")> _
		Public Property ReceitasDespesasCredito() As Decimal
			Get
				' NULL reads as 0; ReceitasDespesasCreditoHasValue distinguishes it from a stored
				' zero.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ReceitasDespesasCredito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ReceitasDespesasCredito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ReceitasDespesasCreditoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ReceitasDespesasCredito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ReceitasDespesasCredito)
				' False writes NULL; True stores 0 only over NULL.
				If Not value Then
					SetColumnValue(Columns.ReceitasDespesasCredito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ReceitasDespesasCredito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ReceitasDespesasDebito")> _
		Public Property ReceitasDespesasDebito() As Decimal
			Get
				' NULL reads as 0, like the other amount columns.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ReceitasDespesasDebito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ReceitasDespesasDebito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ReceitasDespesasDebitoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ReceitasDespesasDebito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ReceitasDespesasDebito)
				' False writes NULL; True fills a NULL with 0 and keeps any stored amount.
				If Not value Then
					SetColumnValue(Columns.ReceitasDespesasDebito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ReceitasDespesasDebito, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Columns are returned by position, not by name: index 0 is the first column added in
		''' GetTableSchema, so these indexes and that order must change together.
		''' </summary>
		Public Shared ReadOnly Property Pk_FolhaCofreMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolhaCofreMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolhaCofrePrincipalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoMovimentoFolhaCofreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property MovimentoBancarioCreditoColumn() As TableSchema.TableColumn
			Get
				' Index 7 is MovimentoBancarioCredito because seven columns precede it: the key,
				' the date, the description and four foreign keys.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MovimentoBancarioDebitoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NumDocColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ReceitasDespesasCreditoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property ReceitasDespesasDebitoColumn() As TableSchema.TableColumn
			Get
				' Index 12 is the last of the thirteen columns added, ReceitasDespesasDebito.
				Return Schema.Columns(12)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property getter and setter uses as keys; each
		''' must be spelled as the ColumnName in GetTableSchema, e.g. the field
		''' Pk_FolhaCofreMovimento holds "PK_FolhaCofreMovimento".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and every other
			''' member here is Shared, so this field is what lets the structure compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FolhaCofreMovimento As String = "PK_FolhaCofreMovimento"
			Public Shared DataMovimento As String = "DataMovimento"
			Public Shared DescricaoMovimento As String = "DescricaoMovimento"
			Public Shared Fk_FolhaCofreMovimento As String = "FK_FolhaCofreMovimento"
			Public Shared Fk_FolhaCofrePrincipal As String = "FK_FolhaCofrePrincipal"
			Public Shared Fk_Sector As String = "FK_Sector"
			Public Shared Fk_TipoMovimentoFolhaCofre As String = "FK_TipoMovimentoFolhaCofre"
			Public Shared MovimentoBancarioCredito As String = "MovimentoBancarioCredito"
			Public Shared MovimentoBancarioDebito As String = "MovimentoBancarioDebito"
			Public Shared NumDoc As String = "NumDoc"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared ReceitasDespesasCredito As String = "ReceitasDespesasCredito"
			Public Shared ReceitasDespesasDebito As String = "ReceitasDespesasDebito"
		End Structure
#End Region
	End Class
End Namespace
