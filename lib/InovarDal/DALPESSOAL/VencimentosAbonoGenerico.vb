Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosAbonoGenericos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosAbonoGenerico
		Inherits ActiveRecord(Of VencimentosAbonoGenerico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema must exist before SetDefaults runs, and MarkNew
		''' comes last so a later save is treated as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. Database defaults are applied through ForceDefaults only
		''' when useDatabaseDefaults is True.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the parameterless and loading constructors one shared step that applies base-class
		''' defaults before a row is loaded.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value; unlike the constructors that create new
		''' records, it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be one of the Columns strings so it
		''' matches a ColumnName in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. Repeat calls do nothing because GetTableSchema
		''' checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so the shared members below are usable before any instance is
		''' created.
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
		''' Runs its body only while IsSchemaInitialized is false. It defines the eight columns of
		''' VencimentosAbonoGenericos, stores them in BaseSchema and registers them with the
		''' SubSonicProviderPessoal provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosAbonoGenericos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the indexes used by the Typed Columns properties: FK_Vencimento
				' 0, TipoDoAbono 1, ValorFixo 2, ValorFixoR 3, Faltas 4, DescontoFaltas 5,
				' ValorFinal 6, PK_VencimentosAbonoGenerico 7. Reordering these calls changes what
				' each accessor returns.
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

				Dim colvarTipoDoAbono As New TableSchema.TableColumn(schema)
				colvarTipoDoAbono.ColumnName = "TipoDoAbono"
				' TipoDoAbono is stored as a plain Int32; this class attaches no meaning to its
				' values.
				colvarTipoDoAbono.DataType = DbType.Int32
				colvarTipoDoAbono.MaxLength = 0
				colvarTipoDoAbono.AutoIncrement = False
				colvarTipoDoAbono.IsNullable = True
				colvarTipoDoAbono.IsPrimaryKey = False
				colvarTipoDoAbono.IsForeignKey = False
				colvarTipoDoAbono.IsReadOnly = False
				schema.Columns.Add(colvarTipoDoAbono)

				Dim colvarValorFixo As New TableSchema.TableColumn(schema)
				colvarValorFixo.ColumnName = "ValorFixo"
				colvarValorFixo.DataType = DbType.Double
				colvarValorFixo.MaxLength = 0
				colvarValorFixo.AutoIncrement = False
				colvarValorFixo.IsNullable = True
				colvarValorFixo.IsPrimaryKey = False
				colvarValorFixo.IsForeignKey = False
				colvarValorFixo.IsReadOnly = False
				schema.Columns.Add(colvarValorFixo)

				Dim colvarValorFixoR As New TableSchema.TableColumn(schema)
				colvarValorFixoR.ColumnName = "ValorFixoR"
				colvarValorFixoR.DataType = DbType.Double
				colvarValorFixoR.MaxLength = 0
				colvarValorFixoR.AutoIncrement = False
				colvarValorFixoR.IsNullable = True
				colvarValorFixoR.IsPrimaryKey = False
				colvarValorFixoR.IsForeignKey = False
				colvarValorFixoR.IsReadOnly = False
				schema.Columns.Add(colvarValorFixoR)

				Dim colvarFaltas As New TableSchema.TableColumn(schema)
				colvarFaltas.ColumnName = "Faltas"
				' Faltas is the only text column. Its MaxLength is 0 like every column here, so
				' this schema sets no length limit for it.
				colvarFaltas.DataType = DbType.String
				colvarFaltas.MaxLength = 0
				colvarFaltas.AutoIncrement = False
				colvarFaltas.IsNullable = True
				colvarFaltas.IsPrimaryKey = False
				colvarFaltas.IsForeignKey = False
				colvarFaltas.IsReadOnly = False
				schema.Columns.Add(colvarFaltas)

				Dim colvarDescontoFaltas As New TableSchema.TableColumn(schema)
				colvarDescontoFaltas.ColumnName = "DescontoFaltas"
				colvarDescontoFaltas.DataType = DbType.Double
				colvarDescontoFaltas.MaxLength = 0
				colvarDescontoFaltas.AutoIncrement = False
				colvarDescontoFaltas.IsNullable = True
				colvarDescontoFaltas.IsPrimaryKey = False
				colvarDescontoFaltas.IsForeignKey = False
				colvarDescontoFaltas.IsReadOnly = False
				schema.Columns.Add(colvarDescontoFaltas)

				Dim colvarValorFinal As New TableSchema.TableColumn(schema)
				colvarValorFinal.ColumnName = "ValorFinal"
				colvarValorFinal.DataType = DbType.Double
				colvarValorFinal.MaxLength = 0
				colvarValorFinal.AutoIncrement = False
				colvarValorFinal.IsNullable = True
				colvarValorFinal.IsPrimaryKey = False
				colvarValorFinal.IsForeignKey = False
				colvarValorFinal.IsReadOnly = False
				schema.Columns.Add(colvarValorFinal)

				' This is the only key column: auto-increment and not nullable, while every column
				' above is nullable.
				Dim colvarPk_VencimentosAbonoGenerico As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosAbonoGenerico.ColumnName = "PK_VencimentosAbonoGenerico"
				colvarPk_VencimentosAbonoGenerico.DataType = DbType.Int32
				colvarPk_VencimentosAbonoGenerico.MaxLength = 0
				colvarPk_VencimentosAbonoGenerico.AutoIncrement = True
				colvarPk_VencimentosAbonoGenerico.IsNullable = False
				colvarPk_VencimentosAbonoGenerico.IsPrimaryKey = True
				colvarPk_VencimentosAbonoGenerico.IsForeignKey = False
				colvarPk_VencimentosAbonoGenerico.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosAbonoGenerico)

				' Schema and the index-based column accessors read this stored table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosAbonoGenericos", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, not BaseSchema, so the table definition is built before the query if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads a nullable Integer and returns 0 for NULL; Fk_VencimentoHasValue shows whether a 0
		''' is real.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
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

		''' <summary>
		''' Excluded from XML. Setting False stores NULL. Setting True writes 0 only over NULL, so
		''' an existing 42 stays 42.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0, so a stored TipoDoAbono of 0 cannot be told from NULL without
		''' TipoDoAbonoHasValue.
		''' </summary>
		<XmlAttribute("TipoDoAbono")> _
		Public Property TipoDoAbono() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDoAbono)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoDoAbono, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoDoAbonoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDoAbono) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoDoAbono)
				If Not value Then
					SetColumnValue(Columns.TipoDoAbono, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoDoAbono, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; ValorFixoHasValue distinguishes the two cases.
		''' </summary>
		<XmlAttribute("ValorFixo")> _
		Public Property ValorFixo() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFixo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorFixoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixo)
				If Not value Then
					SetColumnValue(Columns.ValorFixo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFixo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as ValorFixo, but for the separate ValorFixoR column at
		''' index 3.
		''' </summary>
		<XmlAttribute("ValorFixoR")> _
		Public Property ValorFixoR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixoR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFixoR, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorFixoRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixoR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFixoR)
				If Not value Then
					SetColumnValue(Columns.ValorFixoR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFixoR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns the value as read, with no substitution for NULL and no HasValue pair, because a
		''' String can hold Nothing directly.
		''' </summary>
		<XmlAttribute("Faltas")> _
		Public Property Faltas() As String
			Get
				Return GetColumnValue(Of String)(Columns.Faltas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Faltas, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; check DescontoFaltasHasValue when the absence of a value matters.
		''' </summary>
		<XmlAttribute("DescontoFaltas")> _
		Public Property DescontoFaltas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoFaltas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontoFaltas, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears DescontoFaltas to NULL. Setting True fills 0 only when it is NULL
		''' and otherwise keeps the stored amount.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontoFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontoFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontoFaltas)
				If Not value Then
					SetColumnValue(Columns.DescontoFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontoFaltas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as its own column; this class does not compute ValorFinal from the other values,
		''' it only reads and writes it. NULL reads as 0.
		''' </summary>
		<XmlAttribute("ValorFinal")> _
		Public Property ValorFinal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorFinal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorFinalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorFinal)
				If Not value Then
					SetColumnValue(Columns.ValorFinal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorFinal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads the key as a plain Integer with no NULL mapping, in line with the column being
		''' non-nullable and auto-incremented.
		''' </summary>
		<XmlAttribute("Pk_VencimentosAbonoGenerico")> _
		Public Property Pk_VencimentosAbonoGenerico() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosAbonoGenerico)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosAbonoGenerico, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks the column up by position; index 0 is FK_Vencimento only while it stays the first
		''' column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoDoAbonoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFixoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFixoRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Uses index 4, the fifth column added, which is the String column Faltas.
		''' </summary>
		Public Shared ReadOnly Property FaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescontoFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ValorFinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Uses index 7, the last of the eight columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentosAbonoGenericoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names passed to GetColumnValue and SetColumnValue. Each must
		''' equal its ColumnName in GetTableSchema, for example "PK_VencimentosAbonoGenerico" with
		''' capital PK, even where the property is spelled differently.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member variable;
			''' the shared fields below do not count.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared TipoDoAbono As String = "TipoDoAbono"
			Public Shared ValorFixo As String = "ValorFixo"
			Public Shared ValorFixoR As String = "ValorFixoR"
			Public Shared Faltas As String = "Faltas"
			Public Shared DescontoFaltas As String = "DescontoFaltas"
			Public Shared ValorFinal As String = "ValorFinal"
			Public Shared Pk_VencimentosAbonoGenerico As String = "PK_VencimentosAbonoGenerico"
		End Structure
#End Region
	End Class
End Namespace
