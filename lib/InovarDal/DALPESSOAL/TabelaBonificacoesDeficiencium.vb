Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaBonificacoesDeficiencia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaBonificacoesDeficiencium
		Inherits ActiveRecord(Of TabelaBonificacoesDeficiencium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record in a fixed order: the schema is built first, SetDefaults then
		''' works over its seven columns, and MarkNew makes the next save an insert into
		''' TabelaBonificacoesDeficiencia.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Defaults are applied only for True, through ForceDefaults. False skips SetDefaults
		''' entirely, leaving every column unset until assigned.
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
		''' Fetches one row through LoadByKey on PK_TabelaBonificacaoDeficiencia. Defaults are set
		''' before the load, and MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by a column name and value through LoadByParam, for example Columns.Fk_Escola
		''' with an escola id. Using the Columns strings keeps the spelling identical to the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Runs at the start of each constructor, because GetTableSchema is where the column
		''' definitions that every property relies on are created.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns BaseSchema and builds it first if it is Nothing. Shared callers such as
		''' CreateQuery and the typed column properties therefore never see a missing schema.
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
		''' The strings here name the database table "TabelaBonificacoesDeficiencia", which is
		''' spelled differently from the class name. The Add order fixes positions 0 to 6: AnoCivil,
		''' FK_Escola, key, LimiteInferior, LimiteSuperior, Descricao, Valor. The typed column
		''' properties depend on exactly that order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaBonificacoesDeficiencia", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				' FK_Escola is declared with IsForeignKey False, so this schema records no
				' relation for it; it is stored and queried as an ordinary nullable integer.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				' The key is added third, which is why Pk_TabelaBonificacaoDeficienciaColumn reads
				' index 2 rather than 0 or 1. It is the only non-nullable, AutoIncrement column,
				' so inserts take its value from the database.
				Dim colvarPk_TabelaBonificacaoDeficiencia As New TableSchema.TableColumn(schema)
				colvarPk_TabelaBonificacaoDeficiencia.ColumnName = "PK_TabelaBonificacaoDeficiencia"
				colvarPk_TabelaBonificacaoDeficiencia.DataType = DbType.Int32
				colvarPk_TabelaBonificacaoDeficiencia.MaxLength = 0
				colvarPk_TabelaBonificacaoDeficiencia.AutoIncrement = True
				colvarPk_TabelaBonificacaoDeficiencia.IsNullable = False
				colvarPk_TabelaBonificacaoDeficiencia.IsPrimaryKey = True
				colvarPk_TabelaBonificacaoDeficiencia.IsForeignKey = False
				colvarPk_TabelaBonificacaoDeficiencia.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaBonificacaoDeficiencia)

				' The two limits are independent nullable Doubles. Nothing in this class compares
				' them, so a row with LimiteInferior 10 and LimiteSuperior 5 is stored exactly as
				' given.
				Dim colvarLimiteInferior As New TableSchema.TableColumn(schema)
				colvarLimiteInferior.ColumnName = "LimiteInferior"
				colvarLimiteInferior.DataType = DbType.Double
				colvarLimiteInferior.MaxLength = 0
				colvarLimiteInferior.AutoIncrement = False
				colvarLimiteInferior.IsNullable = True
				colvarLimiteInferior.IsPrimaryKey = False
				colvarLimiteInferior.IsForeignKey = False
				colvarLimiteInferior.IsReadOnly = False
				schema.Columns.Add(colvarLimiteInferior)

				Dim colvarLimiteSuperior As New TableSchema.TableColumn(schema)
				colvarLimiteSuperior.ColumnName = "LimiteSuperior"
				colvarLimiteSuperior.DataType = DbType.Double
				colvarLimiteSuperior.MaxLength = 0
				colvarLimiteSuperior.AutoIncrement = False
				colvarLimiteSuperior.IsNullable = True
				colvarLimiteSuperior.IsPrimaryKey = False
				colvarLimiteSuperior.IsForeignKey = False
				colvarLimiteSuperior.IsReadOnly = False
				schema.Columns.Add(colvarLimiteSuperior)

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

				' Valor is added last, giving it position 6 in ValorColumn; a column appended
				' after it would take position 7.
				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Double
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' Once BaseSchema is set, the Schema property stops rebuilding. The schema is also
				' registered with the SubSonicProviderPessoal provider under the same table name
				' used above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaBonificacoesDeficiencia", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a fresh Query over this table. It uses Schema, so the schema is
		''' created first if this is the first access.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL AnoCivil comes back as 0. Use AnoCivilHasValue when a missing year must be kept
		''' apart from a stored 0.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL. True writes 0 only over a NULL, so an existing 2014 is kept as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A row with no escola reads as Fk_Escola 0, indistinguishable from an escola id of 0
		''' unless Fk_EscolaHasValue is checked.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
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

		''' <summary>
		''' Same switch as the other HasValue properties: False clears to NULL, and True fills a
		''' NULL with 0 but leaves an existing id untouched.
		''' </summary>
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

		''' <summary>
		''' Read as a plain Integer with no NULL fallback, in line with the key's non-nullable
		''' declaration.
		''' </summary>
		<XmlAttribute("Pk_TabelaBonificacaoDeficiencia")> _
		Public Property Pk_TabelaBonificacaoDeficiencia() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaBonificacaoDeficiencia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaBonificacaoDeficiencia, value)
			End Set
		End Property

		''' <summary>
		''' A NULL lower limit reads as 0.0, which is also a usable limit value.
		''' LimiteInferiorHasValue tells a missing limit from a zero one.
		''' </summary>
		<XmlAttribute("LimiteInferior")> _
		Public Property LimiteInferior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteInferior, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML. A NULL limit is therefore written as 0 and comes
		''' back as a stored 0 after deserialization.
		''' </summary>
		<XmlIgnore()> _
		Public Property LimiteInferiorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteInferior)
				If Not value Then
					SetColumnValue(Columns.LimiteInferior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteInferior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL upper limit also reads as 0.0. A range test built only on the getters would treat
		''' a missing LimiteSuperior as 0, so a value of 3.5 would fall above it.
		''' </summary>
		<XmlAttribute("LimiteSuperior")> _
		Public Property LimiteSuperior() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteSuperior, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on from NULL writes 0, and turning it off writes NULL. A stored 12.5 is
		''' kept when it is set to True again.
		''' </summary>
		<XmlIgnore()> _
		Public Property LimiteSuperiorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteSuperior)
				If Not value Then
					SetColumnValue(Columns.LimiteSuperior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteSuperior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' No NULL substitution is done for Descricao; GetColumnValue's result is returned
		''' untouched, unlike the numeric properties.
		''' </summary>
		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		''' <summary>
		''' Valor reads 0 for NULL like the other Doubles. Setting it to any number, 0.0 included,
		''' makes ValorHasValue True.
		''' </summary>
		<XmlAttribute("Valor")> _
		Public Property Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		''' <summary>
		''' Only this flag shows whether Valor is really stored. Setting it False after Valor = 7.25
		''' stores NULL, and Valor then reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns a schema column by position, matching the Add order
		''' in GetTableSchema; changing that order silently shifts which column each one returns.
		''' </summary>
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TabelaBonificacaoDeficienciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteInferiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteSuperiorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used by the property accessors. They must equal the
		''' ColumnName values in GetTableSchema, so "FK_Escola" and
		''' "PK_TabelaBonificacaoDeficiencia" keep the uppercase prefix that the property names do
		''' not.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member, and all the
			''' name fields are Shared, so this field exists only to meet that rule.
			''' </summary>
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Pk_TabelaBonificacaoDeficiencia As String = "PK_TabelaBonificacaoDeficiencia"
			Public Shared LimiteInferior As String = "LimiteInferior"
			Public Shared LimiteSuperior As String = "LimiteSuperior"
			Public Shared Descricao As String = "Descricao"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
