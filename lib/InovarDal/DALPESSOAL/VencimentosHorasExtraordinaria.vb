Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosHorasExtraordinarias table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosHorasExtraordinaria
		Inherits ActiveRecord(Of VencimentosHorasExtraordinaria)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record for insertion. SetSQLProps must run first so the 42-column schema is
		''' registered before SetDefaults reads it. MarkNew runs last so that a later save inserts a
		''' row and leaves PK_VencimentosHorasExtraordinaria for the database to assign.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With True,
		''' ForceDefaults fills the values; with False, no default step runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the three constructors that apply defaults one shared call. It depends on
		''' SetSQLProps having already built the schema.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Reads one row by primary key. PK_VencimentosHorasExtraordinaria is the only column
		''' flagged IsPrimaryKey, so keyID is matched against it; for example, 15 loads the row
		''' whose key is 15.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column, for example Columns.Fk_Vencimento with 3 to find a row whose
		''' FK_Vencimento is 3. If several rows match, the base class decides which one is loaded,
		''' not this constructor.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so it can run from the Schema property without an instance. It only delegates to
		''' GetTableSchema, whose initialization guard makes repeat calls skip the rebuild.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Every typed-column accessor and CreateQuery read the schema through here, so the schema
		''' is built on first use even if no record has been constructed yet.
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
		''' Builds the columns in a fixed order: FK_Vencimento at index 0, forty nullable Double
		''' columns at indexes 1 to 40, and the identity key last at 41. The typed-column accessors
		''' hardcode these indexes, so any insertion, removal or reordering here must be mirrored
		''' there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the SubSonicProviderPessoal provider, so queries built from
				' this schema go through that provider. The table name is plural, unlike the class
				' name, and must match the database.
				Dim schema As New TableSchema.Table("VencimentosHorasExtraordinarias", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0. A nullable Int32 with IsForeignKey False, so this schema records no
				' foreign-key link for the column, whatever its name says.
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

				' Index 1, the first of forty Double columns. All forty have the same settings:
				' nullable, MaxLength 0, not a key, not auto-incremented and not read-only. Only
				' the name and the position differ.
				Dim colvarHoras1D As New TableSchema.TableColumn(schema)
				colvarHoras1D.ColumnName = "Horas1D"
				colvarHoras1D.DataType = DbType.Double
				colvarHoras1D.MaxLength = 0
				colvarHoras1D.AutoIncrement = False
				colvarHoras1D.IsNullable = True
				colvarHoras1D.IsPrimaryKey = False
				colvarHoras1D.IsForeignKey = False
				colvarHoras1D.IsReadOnly = False
				schema.Columns.Add(colvarHoras1D)

				' Index 2. Horas2D is placed next to Horas1D, but the N variants of Horas come
				' much later, at 21 and 22.
				Dim colvarHoras2D As New TableSchema.TableColumn(schema)
				colvarHoras2D.ColumnName = "Horas2D"
				colvarHoras2D.DataType = DbType.Double
				colvarHoras2D.MaxLength = 0
				colvarHoras2D.AutoIncrement = False
				colvarHoras2D.IsNullable = True
				colvarHoras2D.IsPrimaryKey = False
				colvarHoras2D.IsForeignKey = False
				colvarHoras2D.IsReadOnly = False
				schema.Columns.Add(colvarHoras2D)

				' Indexes 3 to 6 hold Valor1D, Valor2D, Valor1N and Valor2N. The blocks that
				' follow add the _L, R and _Lr variants in the same 1D, 2D, 1N, 2N order, ending
				' the Valor group at index 18.
				Dim colvarValor1D As New TableSchema.TableColumn(schema)
				colvarValor1D.ColumnName = "Valor1D"
				colvarValor1D.DataType = DbType.Double
				colvarValor1D.MaxLength = 0
				colvarValor1D.AutoIncrement = False
				colvarValor1D.IsNullable = True
				colvarValor1D.IsPrimaryKey = False
				colvarValor1D.IsForeignKey = False
				colvarValor1D.IsReadOnly = False
				schema.Columns.Add(colvarValor1D)

				Dim colvarValor2D As New TableSchema.TableColumn(schema)
				colvarValor2D.ColumnName = "Valor2D"
				colvarValor2D.DataType = DbType.Double
				colvarValor2D.MaxLength = 0
				colvarValor2D.AutoIncrement = False
				colvarValor2D.IsNullable = True
				colvarValor2D.IsPrimaryKey = False
				colvarValor2D.IsForeignKey = False
				colvarValor2D.IsReadOnly = False
				schema.Columns.Add(colvarValor2D)

				Dim colvarValor1N As New TableSchema.TableColumn(schema)
				colvarValor1N.ColumnName = "Valor1N"
				colvarValor1N.DataType = DbType.Double
				colvarValor1N.MaxLength = 0
				colvarValor1N.AutoIncrement = False
				colvarValor1N.IsNullable = True
				colvarValor1N.IsPrimaryKey = False
				colvarValor1N.IsForeignKey = False
				colvarValor1N.IsReadOnly = False
				schema.Columns.Add(colvarValor1N)

				Dim colvarValor2N As New TableSchema.TableColumn(schema)
				colvarValor2N.ColumnName = "Valor2N"
				colvarValor2N.DataType = DbType.Double
				colvarValor2N.MaxLength = 0
				colvarValor2N.AutoIncrement = False
				colvarValor2N.IsNullable = True
				colvarValor2N.IsPrimaryKey = False
				colvarValor2N.IsForeignKey = False
				colvarValor2N.IsReadOnly = False
				schema.Columns.Add(colvarValor2N)

				' Indexes 7 to 10 hold the _L Valor variants, with an underscore before the L.
				Dim colvarValor1D_L As New TableSchema.TableColumn(schema)
				colvarValor1D_L.ColumnName = "Valor1D_L"
				colvarValor1D_L.DataType = DbType.Double
				colvarValor1D_L.MaxLength = 0
				colvarValor1D_L.AutoIncrement = False
				colvarValor1D_L.IsNullable = True
				colvarValor1D_L.IsPrimaryKey = False
				colvarValor1D_L.IsForeignKey = False
				colvarValor1D_L.IsReadOnly = False
				schema.Columns.Add(colvarValor1D_L)

				Dim colvarValor2D_L As New TableSchema.TableColumn(schema)
				colvarValor2D_L.ColumnName = "Valor2D_L"
				colvarValor2D_L.DataType = DbType.Double
				colvarValor2D_L.MaxLength = 0
				colvarValor2D_L.AutoIncrement = False
				colvarValor2D_L.IsNullable = True
				colvarValor2D_L.IsPrimaryKey = False
				colvarValor2D_L.IsForeignKey = False
				colvarValor2D_L.IsReadOnly = False
				schema.Columns.Add(colvarValor2D_L)

				Dim colvarValor1N_L As New TableSchema.TableColumn(schema)
				colvarValor1N_L.ColumnName = "Valor1N_L"
				colvarValor1N_L.DataType = DbType.Double
				colvarValor1N_L.MaxLength = 0
				colvarValor1N_L.AutoIncrement = False
				colvarValor1N_L.IsNullable = True
				colvarValor1N_L.IsPrimaryKey = False
				colvarValor1N_L.IsForeignKey = False
				colvarValor1N_L.IsReadOnly = False
				schema.Columns.Add(colvarValor1N_L)

				Dim colvarValor2N_L As New TableSchema.TableColumn(schema)
				colvarValor2N_L.ColumnName = "Valor2N_L"
				colvarValor2N_L.DataType = DbType.Double
				colvarValor2N_L.MaxLength = 0
				colvarValor2N_L.AutoIncrement = False
				colvarValor2N_L.IsNullable = True
				colvarValor2N_L.IsPrimaryKey = False
				colvarValor2N_L.IsForeignKey = False
				colvarValor2N_L.IsReadOnly = False
				schema.Columns.Add(colvarValor2N_L)

				' Indexes 11 to 14 hold the R Valor variants. The suffix has no underscore, so the
				' column is "Valor1DR", not "Valor1D_R".
				Dim colvarValor1DR As New TableSchema.TableColumn(schema)
				colvarValor1DR.ColumnName = "Valor1DR"
				colvarValor1DR.DataType = DbType.Double
				colvarValor1DR.MaxLength = 0
				colvarValor1DR.AutoIncrement = False
				colvarValor1DR.IsNullable = True
				colvarValor1DR.IsPrimaryKey = False
				colvarValor1DR.IsForeignKey = False
				colvarValor1DR.IsReadOnly = False
				schema.Columns.Add(colvarValor1DR)

				Dim colvarValor2DR As New TableSchema.TableColumn(schema)
				colvarValor2DR.ColumnName = "Valor2DR"
				colvarValor2DR.DataType = DbType.Double
				colvarValor2DR.MaxLength = 0
				colvarValor2DR.AutoIncrement = False
				colvarValor2DR.IsNullable = True
				colvarValor2DR.IsPrimaryKey = False
				colvarValor2DR.IsForeignKey = False
				colvarValor2DR.IsReadOnly = False
				schema.Columns.Add(colvarValor2DR)

				Dim colvarValor1NR As New TableSchema.TableColumn(schema)
				colvarValor1NR.ColumnName = "Valor1NR"
				colvarValor1NR.DataType = DbType.Double
				colvarValor1NR.MaxLength = 0
				colvarValor1NR.AutoIncrement = False
				colvarValor1NR.IsNullable = True
				colvarValor1NR.IsPrimaryKey = False
				colvarValor1NR.IsForeignKey = False
				colvarValor1NR.IsReadOnly = False
				schema.Columns.Add(colvarValor1NR)

				Dim colvarValor2NR As New TableSchema.TableColumn(schema)
				colvarValor2NR.ColumnName = "Valor2NR"
				colvarValor2NR.DataType = DbType.Double
				colvarValor2NR.MaxLength = 0
				colvarValor2NR.AutoIncrement = False
				colvarValor2NR.IsNullable = True
				colvarValor2NR.IsPrimaryKey = False
				colvarValor2NR.IsForeignKey = False
				colvarValor2NR.IsReadOnly = False
				schema.Columns.Add(colvarValor2NR)

				' Indexes 15 to 18 use a lower-case r after L. The database names use exactly this
				' case, and the Columns struct copies it.
				Dim colvarValor1D_Lr As New TableSchema.TableColumn(schema)
				colvarValor1D_Lr.ColumnName = "Valor1D_Lr"
				colvarValor1D_Lr.DataType = DbType.Double
				colvarValor1D_Lr.MaxLength = 0
				colvarValor1D_Lr.AutoIncrement = False
				colvarValor1D_Lr.IsNullable = True
				colvarValor1D_Lr.IsPrimaryKey = False
				colvarValor1D_Lr.IsForeignKey = False
				colvarValor1D_Lr.IsReadOnly = False
				schema.Columns.Add(colvarValor1D_Lr)

				Dim colvarValor2D_Lr As New TableSchema.TableColumn(schema)
				colvarValor2D_Lr.ColumnName = "Valor2D_Lr"
				colvarValor2D_Lr.DataType = DbType.Double
				colvarValor2D_Lr.MaxLength = 0
				colvarValor2D_Lr.AutoIncrement = False
				colvarValor2D_Lr.IsNullable = True
				colvarValor2D_Lr.IsPrimaryKey = False
				colvarValor2D_Lr.IsForeignKey = False
				colvarValor2D_Lr.IsReadOnly = False
				schema.Columns.Add(colvarValor2D_Lr)

				Dim colvarValor1N_Lr As New TableSchema.TableColumn(schema)
				colvarValor1N_Lr.ColumnName = "Valor1N_Lr"
				colvarValor1N_Lr.DataType = DbType.Double
				colvarValor1N_Lr.MaxLength = 0
				colvarValor1N_Lr.AutoIncrement = False
				colvarValor1N_Lr.IsNullable = True
				colvarValor1N_Lr.IsPrimaryKey = False
				colvarValor1N_Lr.IsForeignKey = False
				colvarValor1N_Lr.IsReadOnly = False
				schema.Columns.Add(colvarValor1N_Lr)

				Dim colvarValor2N_Lr As New TableSchema.TableColumn(schema)
				colvarValor2N_Lr.ColumnName = "Valor2N_Lr"
				colvarValor2N_Lr.DataType = DbType.Double
				colvarValor2N_Lr.MaxLength = 0
				colvarValor2N_Lr.AutoIncrement = False
				colvarValor2N_Lr.IsNullable = True
				colvarValor2N_Lr.IsPrimaryKey = False
				colvarValor2N_Lr.IsForeignKey = False
				colvarValor2N_Lr.IsReadOnly = False
				schema.Columns.Add(colvarValor2N_Lr)

				' Coef1D and Coef2D sit at 19 and 20, between the Valor group and the Horas N
				' group, not beside Coef1N at 35. Do not assume the coefficient columns are
				' contiguous.
				Dim colvarCoef1D As New TableSchema.TableColumn(schema)
				colvarCoef1D.ColumnName = "Coef1D"
				colvarCoef1D.DataType = DbType.Double
				colvarCoef1D.MaxLength = 0
				colvarCoef1D.AutoIncrement = False
				colvarCoef1D.IsNullable = True
				colvarCoef1D.IsPrimaryKey = False
				colvarCoef1D.IsForeignKey = False
				colvarCoef1D.IsReadOnly = False
				schema.Columns.Add(colvarCoef1D)

				Dim colvarCoef2D As New TableSchema.TableColumn(schema)
				colvarCoef2D.ColumnName = "Coef2D"
				colvarCoef2D.DataType = DbType.Double
				colvarCoef2D.MaxLength = 0
				colvarCoef2D.AutoIncrement = False
				colvarCoef2D.IsNullable = True
				colvarCoef2D.IsPrimaryKey = False
				colvarCoef2D.IsForeignKey = False
				colvarCoef2D.IsReadOnly = False
				schema.Columns.Add(colvarCoef2D)

				' Horas1N at 21 and Horas2N at 22 are separated from Horas1D and Horas2D at 1 and
				' 2. Index positions cannot be worked out from name patterns in this table.
				Dim colvarHoras1N As New TableSchema.TableColumn(schema)
				colvarHoras1N.ColumnName = "Horas1N"
				colvarHoras1N.DataType = DbType.Double
				colvarHoras1N.MaxLength = 0
				colvarHoras1N.AutoIncrement = False
				colvarHoras1N.IsNullable = True
				colvarHoras1N.IsPrimaryKey = False
				colvarHoras1N.IsForeignKey = False
				colvarHoras1N.IsReadOnly = False
				schema.Columns.Add(colvarHoras1N)

				Dim colvarHoras2N As New TableSchema.TableColumn(schema)
				colvarHoras2N.ColumnName = "Horas2N"
				colvarHoras2N.DataType = DbType.Double
				colvarHoras2N.MaxLength = 0
				colvarHoras2N.AutoIncrement = False
				colvarHoras2N.IsNullable = True
				colvarHoras2N.IsPrimaryKey = False
				colvarHoras2N.IsForeignKey = False
				colvarHoras2N.IsReadOnly = False
				schema.Columns.Add(colvarHoras2N)

				' Indexes 23 to 26 hold the _L Horas variants, in the same 1D, 2D, 1N, 2N order as
				' the Valor group.
				Dim colvarHoras1D_L As New TableSchema.TableColumn(schema)
				colvarHoras1D_L.ColumnName = "Horas1D_L"
				colvarHoras1D_L.DataType = DbType.Double
				colvarHoras1D_L.MaxLength = 0
				colvarHoras1D_L.AutoIncrement = False
				colvarHoras1D_L.IsNullable = True
				colvarHoras1D_L.IsPrimaryKey = False
				colvarHoras1D_L.IsForeignKey = False
				colvarHoras1D_L.IsReadOnly = False
				schema.Columns.Add(colvarHoras1D_L)

				Dim colvarHoras2D_L As New TableSchema.TableColumn(schema)
				colvarHoras2D_L.ColumnName = "Horas2D_L"
				colvarHoras2D_L.DataType = DbType.Double
				colvarHoras2D_L.MaxLength = 0
				colvarHoras2D_L.AutoIncrement = False
				colvarHoras2D_L.IsNullable = True
				colvarHoras2D_L.IsPrimaryKey = False
				colvarHoras2D_L.IsForeignKey = False
				colvarHoras2D_L.IsReadOnly = False
				schema.Columns.Add(colvarHoras2D_L)

				Dim colvarHoras1N_L As New TableSchema.TableColumn(schema)
				colvarHoras1N_L.ColumnName = "Horas1N_L"
				colvarHoras1N_L.DataType = DbType.Double
				colvarHoras1N_L.MaxLength = 0
				colvarHoras1N_L.AutoIncrement = False
				colvarHoras1N_L.IsNullable = True
				colvarHoras1N_L.IsPrimaryKey = False
				colvarHoras1N_L.IsForeignKey = False
				colvarHoras1N_L.IsReadOnly = False
				schema.Columns.Add(colvarHoras1N_L)

				Dim colvarHoras2N_L As New TableSchema.TableColumn(schema)
				colvarHoras2N_L.ColumnName = "Horas2N_L"
				colvarHoras2N_L.DataType = DbType.Double
				colvarHoras2N_L.MaxLength = 0
				colvarHoras2N_L.AutoIncrement = False
				colvarHoras2N_L.IsNullable = True
				colvarHoras2N_L.IsPrimaryKey = False
				colvarHoras2N_L.IsForeignKey = False
				colvarHoras2N_L.IsReadOnly = False
				schema.Columns.Add(colvarHoras2N_L)

				' Indexes 27 to 30 hold the R Horas variants.
				Dim colvarHoras1DR As New TableSchema.TableColumn(schema)
				colvarHoras1DR.ColumnName = "Horas1DR"
				colvarHoras1DR.DataType = DbType.Double
				colvarHoras1DR.MaxLength = 0
				colvarHoras1DR.AutoIncrement = False
				colvarHoras1DR.IsNullable = True
				colvarHoras1DR.IsPrimaryKey = False
				colvarHoras1DR.IsForeignKey = False
				colvarHoras1DR.IsReadOnly = False
				schema.Columns.Add(colvarHoras1DR)

				Dim colvarHoras2DR As New TableSchema.TableColumn(schema)
				colvarHoras2DR.ColumnName = "Horas2DR"
				colvarHoras2DR.DataType = DbType.Double
				colvarHoras2DR.MaxLength = 0
				colvarHoras2DR.AutoIncrement = False
				colvarHoras2DR.IsNullable = True
				colvarHoras2DR.IsPrimaryKey = False
				colvarHoras2DR.IsForeignKey = False
				colvarHoras2DR.IsReadOnly = False
				schema.Columns.Add(colvarHoras2DR)

				Dim colvarHoras1NR As New TableSchema.TableColumn(schema)
				colvarHoras1NR.ColumnName = "Horas1NR"
				colvarHoras1NR.DataType = DbType.Double
				colvarHoras1NR.MaxLength = 0
				colvarHoras1NR.AutoIncrement = False
				colvarHoras1NR.IsNullable = True
				colvarHoras1NR.IsPrimaryKey = False
				colvarHoras1NR.IsForeignKey = False
				colvarHoras1NR.IsReadOnly = False
				schema.Columns.Add(colvarHoras1NR)

				Dim colvarHoras2NR As New TableSchema.TableColumn(schema)
				colvarHoras2NR.ColumnName = "Horas2NR"
				colvarHoras2NR.DataType = DbType.Double
				colvarHoras2NR.MaxLength = 0
				colvarHoras2NR.AutoIncrement = False
				colvarHoras2NR.IsNullable = True
				colvarHoras2NR.IsPrimaryKey = False
				colvarHoras2NR.IsForeignKey = False
				colvarHoras2NR.IsReadOnly = False
				schema.Columns.Add(colvarHoras2NR)

				' Indexes 31 to 34 hold the _Lr Horas variants, which close the Horas group.
				Dim colvarHoras1D_Lr As New TableSchema.TableColumn(schema)
				colvarHoras1D_Lr.ColumnName = "Horas1D_Lr"
				colvarHoras1D_Lr.DataType = DbType.Double
				colvarHoras1D_Lr.MaxLength = 0
				colvarHoras1D_Lr.AutoIncrement = False
				colvarHoras1D_Lr.IsNullable = True
				colvarHoras1D_Lr.IsPrimaryKey = False
				colvarHoras1D_Lr.IsForeignKey = False
				colvarHoras1D_Lr.IsReadOnly = False
				schema.Columns.Add(colvarHoras1D_Lr)

				Dim colvarHoras2D_Lr As New TableSchema.TableColumn(schema)
				colvarHoras2D_Lr.ColumnName = "Horas2D_Lr"
				colvarHoras2D_Lr.DataType = DbType.Double
				colvarHoras2D_Lr.MaxLength = 0
				colvarHoras2D_Lr.AutoIncrement = False
				colvarHoras2D_Lr.IsNullable = True
				colvarHoras2D_Lr.IsPrimaryKey = False
				colvarHoras2D_Lr.IsForeignKey = False
				colvarHoras2D_Lr.IsReadOnly = False
				schema.Columns.Add(colvarHoras2D_Lr)

				Dim colvarHoras1N_Lr As New TableSchema.TableColumn(schema)
				colvarHoras1N_Lr.ColumnName = "Horas1N_Lr"
				colvarHoras1N_Lr.DataType = DbType.Double
				colvarHoras1N_Lr.MaxLength = 0
				colvarHoras1N_Lr.AutoIncrement = False
				colvarHoras1N_Lr.IsNullable = True
				colvarHoras1N_Lr.IsPrimaryKey = False
				colvarHoras1N_Lr.IsForeignKey = False
				colvarHoras1N_Lr.IsReadOnly = False
				schema.Columns.Add(colvarHoras1N_Lr)

				Dim colvarHoras2N_Lr As New TableSchema.TableColumn(schema)
				colvarHoras2N_Lr.ColumnName = "Horas2N_Lr"
				colvarHoras2N_Lr.DataType = DbType.Double
				colvarHoras2N_Lr.MaxLength = 0
				colvarHoras2N_Lr.AutoIncrement = False
				colvarHoras2N_Lr.IsNullable = True
				colvarHoras2N_Lr.IsPrimaryKey = False
				colvarHoras2N_Lr.IsForeignKey = False
				colvarHoras2N_Lr.IsReadOnly = False
				schema.Columns.Add(colvarHoras2N_Lr)

				' Coef1N and Coef2N sit at 35 and 36, after every Horas column.
				Dim colvarCoef1N As New TableSchema.TableColumn(schema)
				colvarCoef1N.ColumnName = "Coef1N"
				colvarCoef1N.DataType = DbType.Double
				colvarCoef1N.MaxLength = 0
				colvarCoef1N.AutoIncrement = False
				colvarCoef1N.IsNullable = True
				colvarCoef1N.IsPrimaryKey = False
				colvarCoef1N.IsForeignKey = False
				colvarCoef1N.IsReadOnly = False
				schema.Columns.Add(colvarCoef1N)

				Dim colvarCoef2N As New TableSchema.TableColumn(schema)
				colvarCoef2N.ColumnName = "Coef2N"
				colvarCoef2N.DataType = DbType.Double
				colvarCoef2N.MaxLength = 0
				colvarCoef2N.AutoIncrement = False
				colvarCoef2N.IsNullable = True
				colvarCoef2N.IsPrimaryKey = False
				colvarCoef2N.IsForeignKey = False
				colvarCoef2N.IsReadOnly = False
				schema.Columns.Add(colvarCoef2N)

				' Indexes 37 to 40 hold Coef1DR, Coef2DR, Coef1NR and Coef2NR. These are the last
				' Double columns before the key.
				Dim colvarCoef1DR As New TableSchema.TableColumn(schema)
				colvarCoef1DR.ColumnName = "Coef1DR"
				colvarCoef1DR.DataType = DbType.Double
				colvarCoef1DR.MaxLength = 0
				colvarCoef1DR.AutoIncrement = False
				colvarCoef1DR.IsNullable = True
				colvarCoef1DR.IsPrimaryKey = False
				colvarCoef1DR.IsForeignKey = False
				colvarCoef1DR.IsReadOnly = False
				schema.Columns.Add(colvarCoef1DR)

				Dim colvarCoef2DR As New TableSchema.TableColumn(schema)
				colvarCoef2DR.ColumnName = "Coef2DR"
				colvarCoef2DR.DataType = DbType.Double
				colvarCoef2DR.MaxLength = 0
				colvarCoef2DR.AutoIncrement = False
				colvarCoef2DR.IsNullable = True
				colvarCoef2DR.IsPrimaryKey = False
				colvarCoef2DR.IsForeignKey = False
				colvarCoef2DR.IsReadOnly = False
				schema.Columns.Add(colvarCoef2DR)

				Dim colvarCoef1NR As New TableSchema.TableColumn(schema)
				colvarCoef1NR.ColumnName = "Coef1NR"
				colvarCoef1NR.DataType = DbType.Double
				colvarCoef1NR.MaxLength = 0
				colvarCoef1NR.AutoIncrement = False
				colvarCoef1NR.IsNullable = True
				colvarCoef1NR.IsPrimaryKey = False
				colvarCoef1NR.IsForeignKey = False
				colvarCoef1NR.IsReadOnly = False
				schema.Columns.Add(colvarCoef1NR)

				Dim colvarCoef2NR As New TableSchema.TableColumn(schema)
				colvarCoef2NR.ColumnName = "Coef2NR"
				colvarCoef2NR.DataType = DbType.Double
				colvarCoef2NR.MaxLength = 0
				colvarCoef2NR.AutoIncrement = False
				colvarCoef2NR.IsNullable = True
				colvarCoef2NR.IsPrimaryKey = False
				colvarCoef2NR.IsForeignKey = False
				colvarCoef2NR.IsReadOnly = False
				schema.Columns.Add(colvarCoef2NR)

				' Index 41, the last column. It is a non-nullable, AutoIncrement Int32 and the
				' only primary key, so the base class identifies rows by it and the database
				' assigns it on insert.
				Dim colvarPk_VencimentosHorasExtraordinaria As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosHorasExtraordinaria.ColumnName = "PK_VencimentosHorasExtraordinaria"
				colvarPk_VencimentosHorasExtraordinaria.DataType = DbType.Int32
				colvarPk_VencimentosHorasExtraordinaria.MaxLength = 0
				colvarPk_VencimentosHorasExtraordinaria.AutoIncrement = True
				colvarPk_VencimentosHorasExtraordinaria.IsNullable = False
				colvarPk_VencimentosHorasExtraordinaria.IsPrimaryKey = True
				colvarPk_VencimentosHorasExtraordinaria.IsForeignKey = False
				colvarPk_VencimentosHorasExtraordinaria.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosHorasExtraordinaria)

				' Stored in the shared base slot that the Schema property tests. Once set, later
				' Schema reads return it without rebuilding.
				BaseSchema = schema
				' Registers the schema with the provider under the plural table name, so lookups
				' by table name through that provider get this same object.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosHorasExtraordinarias", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query against this table. Going through Schema ensures all 42 columns exist
		''' before the query uses them.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL FK_Vencimento reads as 0, and a stored value can also be 0, so use
		''' Fk_VencimentoHasValue to tell them apart. The XML attribute is spelled Fk_Vencimento,
		''' which differs in case from the database column FK_Vencimento.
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
		''' XmlIgnore keeps this flag out of serialized output. A NULL FK_Vencimento is therefore
		''' written to XML as 0 and comes back from XML as 0, not NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always writes NULL. True writes 0 only when the column currently holds
				' NULL and otherwise leaves it alone: holding 4, True keeps 4; holding NULL, True
				' stores 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 1. A NULL reads as 0, so a sum over this property counts missing hours as
		''' zero. Horas1DHasValue reports whether a value is really stored.
		''' </summary>
		<XmlAttribute("Horas1D")> _
		Public Property Horas1D() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1D, value)
			End Set
		End Property

		''' <summary>
		''' Example: with Horas1D NULL, this returns False and Horas1D returns 0. Setting this to
		''' True stores 0, and after that it returns True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D)
				If Not value Then
					SetColumnValue(Columns.Horas1D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1D, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 2. Assigning, for example, 3.5 stores 3.5. This property cannot store NULL;
		''' only Horas2DHasValue = False can.
		''' </summary>
		<XmlAttribute("Horas2D")> _
		Public Property Horas2D() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2D, value)
			End Set
		End Property

		''' <summary>
		''' Setting False on a row holding 3.5 replaces the 3.5 with NULL. Setting True afterwards
		''' stores only 0; the 3.5 is not restored.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D)
				If Not value Then
					SetColumnValue(Columns.Horas2D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2D, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 3. The getter turns NULL into 0 before returning, so a test such as Valor1D
		''' &gt; 0 is False both for a stored zero and for a missing value.
		''' </summary>
		<XmlAttribute("Valor1D")> _
		Public Property Valor1D() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1D, value)
			End Set
		End Property

		''' <summary>
		''' Check this before treating Valor1D as zero. True means the column holds a real value,
		''' which may itself be 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D)
				If Not value Then
					SetColumnValue(Columns.Valor1D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1D, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 4. Serialized as the XML attribute Valor2D; a NULL is written as 0 because
		''' the HasValue flag is not serialized.
		''' </summary>
		<XmlAttribute("Valor2D")> _
		Public Property Valor2D() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2D, value)
			End Set
		End Property

		''' <summary>
		''' Setting True twice in a row changes nothing after the first call, because 0 is written
		''' only while the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D)
				If Not value Then
					SetColumnValue(Columns.Valor2D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2D, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 5, the first N column in the Valor group.
		''' </summary>
		<XmlAttribute("Valor1N")> _
		Public Property Valor1N() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1N, value)
			End Set
		End Property

		''' <summary>
		''' Reads the stored column directly, so it stays correct even after Valor1N has been read
		''' as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1NHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N)
				If Not value Then
					SetColumnValue(Columns.Valor1N, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1N, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 6. Assigning 0 here stores a real 0, and Valor2NHasValue then returns True.
		''' </summary>
		<XmlAttribute("Valor2N")> _
		Public Property Valor2N() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2N, value)
			End Set
		End Property

		''' <summary>
		''' The only way to clear Valor2N back to NULL is to set this to False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2NHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N)
				If Not value Then
					SetColumnValue(Columns.Valor2N, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2N, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 7. The XML attribute and the property both keep the underscore, matching the
		''' database column Valor1D_L.
		''' </summary>
		<XmlAttribute("Valor1D_L")> _
		Public Property Valor1D_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1D_L, value)
			End Set
		End Property

		''' <summary>
		''' Example: a new record where Valor1D_L was never set and no default filled it returns
		''' False here.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1D_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D_L)
				If Not value Then
					SetColumnValue(Columns.Valor1D_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1D_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 8. A NULL reads as 0, like every Double column in this class.
		''' </summary>
		<XmlAttribute("Valor2D_L")> _
		Public Property Valor2D_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2D_L, value)
			End Set
		End Property

		''' <summary>
		''' Setting False on a row holding 80 stores NULL, so Valor2D_L still reads 0 but this flag
		''' now reports False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2D_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D_L)
				If Not value Then
					SetColumnValue(Columns.Valor2D_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2D_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 9.
		''' </summary>
		<XmlAttribute("Valor1N_L")> _
		Public Property Valor1N_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1N_L, value)
			End Set
		End Property

		''' <summary>
		''' True writes 0 only when the column is empty; for example, an existing 42.5 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1N_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N_L)
				If Not value Then
					SetColumnValue(Columns.Valor1N_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1N_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 10, the last _L Valor column.
		''' </summary>
		<XmlAttribute("Valor2N_L")> _
		Public Property Valor2N_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2N_L, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-versus-zero flag as the other HasValue properties, applied to Valor2N_L.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2N_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N_L)
				If Not value Then
					SetColumnValue(Columns.Valor2N_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2N_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 11. The suffix is R with no underscore, which must match Columns.Valor1DR
		''' exactly.
		''' </summary>
		<XmlAttribute("Valor1DR")> _
		Public Property Valor1DR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1DR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1DR, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML; after an XML round trip a NULL Valor1DR comes back as 0 and this flag
		''' returns True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1DRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1DR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1DR)
				If Not value Then
					SetColumnValue(Columns.Valor1DR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1DR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 12.
		''' </summary>
		<XmlAttribute("Valor2DR")> _
		Public Property Valor2DR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2DR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2DR, value)
			End Set
		End Property

		''' <summary>
		''' Setting False removes the stored value entirely; reading Valor2DR afterwards gives 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2DRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2DR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2DR)
				If Not value Then
					SetColumnValue(Columns.Valor2DR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2DR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 13.
		''' </summary>
		<XmlAttribute("Valor1NR")> _
		Public Property Valor1NR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1NR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1NR, value)
			End Set
		End Property

		''' <summary>
		''' Example: holding 17, setting True leaves 17; holding NULL, setting True stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1NRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1NR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1NR)
				If Not value Then
					SetColumnValue(Columns.Valor1NR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1NR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 14, the last R Valor column.
		''' </summary>
		<XmlAttribute("Valor2NR")> _
		Public Property Valor2NR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2NR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2NR, value)
			End Set
		End Property

		''' <summary>
		''' Reports False only for NULL; a stored 0 reports True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2NRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2NR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2NR)
				If Not value Then
					SetColumnValue(Columns.Valor2NR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2NR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 15. The name ends in L followed by a lower-case r, and the case must match
		''' Columns.Valor1D_Lr.
		''' </summary>
		<XmlAttribute("Valor1D_Lr")> _
		Public Property Valor1D_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1D_Lr, value)
			End Set
		End Property

		''' <summary>
		''' Checks the same column the getter reads; only this flag shows whether a 0 from
		''' Valor1D_Lr was stored or missing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1D_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1D_Lr)
				If Not value Then
					SetColumnValue(Columns.Valor1D_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1D_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 16.
		''' </summary>
		<XmlAttribute("Valor2D_Lr")> _
		Public Property Valor2D_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2D_Lr, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True fills 0 only into an empty column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2D_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2D_Lr)
				If Not value Then
					SetColumnValue(Columns.Valor2D_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2D_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 17.
		''' </summary>
		<XmlAttribute("Valor1N_Lr")> _
		Public Property Valor1N_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor1N_Lr, value)
			End Set
		End Property

		''' <summary>
		''' Example: setting Valor1N_Lr = 9.25 makes this return True; setting this to False then
		''' stores NULL and Valor1N_Lr reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor1N_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor1N_Lr)
				If Not value Then
					SetColumnValue(Columns.Valor1N_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor1N_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 18, which ends the Valor group.
		''' </summary>
		<XmlAttribute("Valor2N_Lr")> _
		Public Property Valor2N_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor2N_Lr, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-versus-zero flag, applied to Valor2N_Lr.
		''' </summary>
		<XmlIgnore()> _
		Public Property Valor2N_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor2N_Lr)
				If Not value Then
					SetColumnValue(Columns.Valor2N_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor2N_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 19. A NULL coefficient reads as 0, so a product such as hours times Coef1D
		''' gives 0 rather than failing; check Coef1DHasValue where that matters.
		''' </summary>
		<XmlAttribute("Coef1D")> _
		Public Property Coef1D() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef1D, value)
			End Set
		End Property

		''' <summary>
		''' Example: holding 1.5, this returns True. After setting it to False, Coef1D reads 0 and
		''' this returns False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef1DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef1D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1D)
				If Not value Then
					SetColumnValue(Columns.Coef1D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef1D, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 20.
		''' </summary>
		<XmlAttribute("Coef2D")> _
		Public Property Coef2D() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2D)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef2D, value)
			End Set
		End Property

		''' <summary>
		''' True stores 0 only when the column is empty, so an existing coefficient of 2 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef2DHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef2D) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2D)
				If Not value Then
					SetColumnValue(Columns.Coef2D, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef2D, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 21, away from Horas1D at index 1.
		''' </summary>
		<XmlAttribute("Horas1N")> _
		Public Property Horas1N() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1N, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether Horas1N is really stored, since its getter gives 0 for NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1NHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N)
				If Not value Then
					SetColumnValue(Columns.Horas1N, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1N, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 22.
		''' </summary>
		<XmlAttribute("Horas2N")> _
		Public Property Horas2N() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2N, value)
			End Set
		End Property

		''' <summary>
		''' Setting False on a row holding 6 clears it to NULL, and Horas2N then reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2NHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N)
				If Not value Then
					SetColumnValue(Columns.Horas2N, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2N, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 23, the first _L Horas column.
		''' </summary>
		<XmlAttribute("Horas1D_L")> _
		Public Property Horas1D_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1D_L, value)
			End Set
		End Property

		''' <summary>
		''' Example: if Horas1D_L was never set and no default filled it, this returns False and
		''' Horas1D_L reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1D_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D_L)
				If Not value Then
					SetColumnValue(Columns.Horas1D_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1D_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 24.
		''' </summary>
		<XmlAttribute("Horas2D_L")> _
		Public Property Horas2D_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2D_L, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML; a NULL Horas2D_L is serialized as 0 and read back as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2D_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D_L)
				If Not value Then
					SetColumnValue(Columns.Horas2D_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2D_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 25.
		''' </summary>
		<XmlAttribute("Horas1N_L")> _
		Public Property Horas1N_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1N_L, value)
			End Set
		End Property

		''' <summary>
		''' True fills 0 only when the column is NULL; a stored 2.25 stays 2.25.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1N_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N_L)
				If Not value Then
					SetColumnValue(Columns.Horas1N_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1N_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 26, the last _L Horas column.
		''' </summary>
		<XmlAttribute("Horas2N_L")> _
		Public Property Horas2N_L() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N_L)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2N_L, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-versus-zero flag, applied to Horas2N_L.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2N_LHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N_L) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N_L)
				If Not value Then
					SetColumnValue(Columns.Horas2N_L, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2N_L, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 27. The R suffix has no underscore, as in Columns.Horas1DR.
		''' </summary>
		<XmlAttribute("Horas1DR")> _
		Public Property Horas1DR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1DR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1DR, value)
			End Set
		End Property

		''' <summary>
		''' False always writes NULL, whatever the column held before.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1DRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1DR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1DR)
				If Not value Then
					SetColumnValue(Columns.Horas1DR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1DR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 28.
		''' </summary>
		<XmlAttribute("Horas2DR")> _
		Public Property Horas2DR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2DR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2DR, value)
			End Set
		End Property

		''' <summary>
		''' Example: holding 0, this returns True, because only NULL makes it False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2DRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2DR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2DR)
				If Not value Then
					SetColumnValue(Columns.Horas2DR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2DR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 29.
		''' </summary>
		<XmlAttribute("Horas1NR")> _
		Public Property Horas1NR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1NR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1NR, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on an empty column stores 0; setting it again makes no further change.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1NRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1NR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1NR)
				If Not value Then
					SetColumnValue(Columns.Horas1NR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1NR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 30, the last R Horas column.
		''' </summary>
		<XmlAttribute("Horas2NR")> _
		Public Property Horas2NR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2NR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2NR, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether Horas2NR has a stored value; its getter alone cannot show this.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2NRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2NR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2NR)
				If Not value Then
					SetColumnValue(Columns.Horas2NR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2NR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 31. The lower-case r must match Columns.Horas1D_Lr.
		''' </summary>
		<XmlAttribute("Horas1D_Lr")> _
		Public Property Horas1D_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1D_Lr, value)
			End Set
		End Property

		''' <summary>
		''' Example: holding 4.5, setting False stores NULL and Horas1D_Lr then reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1D_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1D_Lr)
				If Not value Then
					SetColumnValue(Columns.Horas1D_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1D_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 32.
		''' </summary>
		<XmlAttribute("Horas2D_Lr")> _
		Public Property Horas2D_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2D_Lr, value)
			End Set
		End Property

		''' <summary>
		''' True stores 0 only when the column is empty.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2D_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2D_Lr)
				If Not value Then
					SetColumnValue(Columns.Horas2D_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2D_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 33.
		''' </summary>
		<XmlAttribute("Horas1N_Lr")> _
		Public Property Horas1N_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas1N_Lr, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML, so a NULL Horas1N_Lr is written as 0 when serialized.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas1N_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas1N_Lr)
				If Not value Then
					SetColumnValue(Columns.Horas1N_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas1N_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 34, the last column of the Horas group.
		''' </summary>
		<XmlAttribute("Horas2N_Lr")> _
		Public Property Horas2N_Lr() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N_Lr)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas2N_Lr, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-versus-zero flag, applied to Horas2N_Lr.
		''' </summary>
		<XmlIgnore()> _
		Public Property Horas2N_LrHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N_Lr) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas2N_Lr)
				If Not value Then
					SetColumnValue(Columns.Horas2N_Lr, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas2N_Lr, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 35, far from Coef1D at 19. A NULL reads as 0.
		''' </summary>
		<XmlAttribute("Coef1N")> _
		Public Property Coef1N() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1N)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef1N, value)
			End Set
		End Property

		''' <summary>
		''' Example: holding NULL, setting True stores 0 and Coef1N then reads 0 with this flag
		''' True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef1NHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef1N) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1N)
				If Not value Then
					SetColumnValue(Columns.Coef1N, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef1N, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 36.
		''' </summary>
		<XmlAttribute("Coef2N")> _
		Public Property Coef2N() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2N)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef2N, value)
			End Set
		End Property

		''' <summary>
		''' False clears Coef2N to NULL; True keeps any stored value, such as 1.25.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef2NHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef2N) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2N)
				If Not value Then
					SetColumnValue(Columns.Coef2N, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef2N, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 37.
		''' </summary>
		<XmlAttribute("Coef1DR")> _
		Public Property Coef1DR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1DR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef1DR, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether Coef1DR is really stored rather than defaulted to 0 by its getter.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef1DRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef1DR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1DR)
				If Not value Then
					SetColumnValue(Columns.Coef1DR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef1DR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 38.
		''' </summary>
		<XmlAttribute("Coef2DR")> _
		Public Property Coef2DR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2DR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef2DR, value)
			End Set
		End Property

		''' <summary>
		''' Setting False, then True, leaves 0, not the earlier value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef2DRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef2DR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2DR)
				If Not value Then
					SetColumnValue(Columns.Coef2DR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef2DR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 39.
		''' </summary>
		<XmlAttribute("Coef1NR")> _
		Public Property Coef1NR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1NR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef1NR, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as the other coefficient flags: only NULL reports False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef1NRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef1NR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef1NR)
				If Not value Then
					SetColumnValue(Columns.Coef1NR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef1NR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps index 40, the last Double column.
		''' </summary>
		<XmlAttribute("Coef2NR")> _
		Public Property Coef2NR() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2NR)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Coef2NR, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-versus-zero flag, applied to Coef2NR, the last of the forty.
		''' </summary>
		<XmlIgnore()> _
		Public Property Coef2NRHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Coef2NR) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Coef2NR)
				If Not value Then
					SetColumnValue(Columns.Coef2NR, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Coef2NR, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a plain Integer with no NULL fallback, because the schema marks the key column
		''' non-nullable. The value comes from the database on insert.
		''' </summary>
		<XmlAttribute("Pk_VencimentosHorasExtraordinaria")> _
		Public Property Pk_VencimentosHorasExtraordinaria() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosHorasExtraordinaria)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosHorasExtraordinaria, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors return schema columns by fixed position, not by name. Each index must
		''' match the order GetTableSchema adds columns; for example, Fk_VencimentoColumn at 0 is
		''' the first column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Horas1DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3. Valor1DColumn is the fourth column added, after FK_Vencimento, Horas1D and
		''' Horas2D.
		''' </summary>
		Public Shared ReadOnly Property Valor1DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Valor1NColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2NColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Valor1D_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2D_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Valor1N_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2N_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 starts the R Valor variants.
		''' </summary>
		Public Shared ReadOnly Property Valor1DRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2DRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Valor1NRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2NRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Valor1D_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2D_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Valor1N_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Valor2N_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19. The coefficient columns are split between 19 to 20 and 35 to 40.
		''' </summary>
		Public Shared ReadOnly Property Coef1DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property Coef2DColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Index 21. The Horas N pair is not beside the Horas D pair at 1 and 2.
		''' </summary>
		Public Shared ReadOnly Property Horas1NColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2NColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property Horas1D_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2D_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property Horas1N_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2N_LColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' Index 27 starts the R Horas variants.
		''' </summary>
		Public Shared ReadOnly Property Horas1DRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2DRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property Horas1NRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2NRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property Horas1D_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2D_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property Horas1N_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property Horas2N_LrColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' Index 35. This Coef N pair follows the whole Horas group.
		''' </summary>
		Public Shared ReadOnly Property Coef1NColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property Coef2NColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property Coef1DRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		Public Shared ReadOnly Property Coef2DRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		Public Shared ReadOnly Property Coef1NRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		Public Shared ReadOnly Property Coef2NRColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' Index 41, the last position. It shifts if any column is added before the key in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentosHorasExtraordinariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings holding the exact database column names. Every property getter and setter
		''' passes these to GetColumnValue and SetColumnValue, so changing a string points that
		''' property at a different column name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must have at least one instance field, and this field meets
			''' that rule; the useful members are the shared strings.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Upper-case FK, matching the database column, while the property and XML attribute
			''' are spelled Fk_Vencimento.
			''' </summary>
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Horas1D As String = "Horas1D"
			Public Shared Horas2D As String = "Horas2D"
			Public Shared Valor1D As String = "Valor1D"
			Public Shared Valor2D As String = "Valor2D"
			Public Shared Valor1N As String = "Valor1N"
			Public Shared Valor2N As String = "Valor2N"
			Public Shared Valor1D_L As String = "Valor1D_L"
			Public Shared Valor2D_L As String = "Valor2D_L"
			Public Shared Valor1N_L As String = "Valor1N_L"
			Public Shared Valor2N_L As String = "Valor2N_L"
			Public Shared Valor1DR As String = "Valor1DR"
			Public Shared Valor2DR As String = "Valor2DR"
			Public Shared Valor1NR As String = "Valor1NR"
			Public Shared Valor2NR As String = "Valor2NR"
			Public Shared Valor1D_Lr As String = "Valor1D_Lr"
			Public Shared Valor2D_Lr As String = "Valor2D_Lr"
			Public Shared Valor1N_Lr As String = "Valor1N_Lr"
			Public Shared Valor2N_Lr As String = "Valor2N_Lr"
			Public Shared Coef1D As String = "Coef1D"
			Public Shared Coef2D As String = "Coef2D"
			Public Shared Horas1N As String = "Horas1N"
			Public Shared Horas2N As String = "Horas2N"
			Public Shared Horas1D_L As String = "Horas1D_L"
			Public Shared Horas2D_L As String = "Horas2D_L"
			Public Shared Horas1N_L As String = "Horas1N_L"
			Public Shared Horas2N_L As String = "Horas2N_L"
			Public Shared Horas1DR As String = "Horas1DR"
			Public Shared Horas2DR As String = "Horas2DR"
			Public Shared Horas1NR As String = "Horas1NR"
			Public Shared Horas2NR As String = "Horas2NR"
			Public Shared Horas1D_Lr As String = "Horas1D_Lr"
			Public Shared Horas2D_Lr As String = "Horas2D_Lr"
			Public Shared Horas1N_Lr As String = "Horas1N_Lr"
			Public Shared Horas2N_Lr As String = "Horas2N_Lr"
			Public Shared Coef1N As String = "Coef1N"
			Public Shared Coef2N As String = "Coef2N"
			Public Shared Coef1DR As String = "Coef1DR"
			Public Shared Coef2DR As String = "Coef2DR"
			Public Shared Coef1NR As String = "Coef1NR"
			Public Shared Coef2NR As String = "Coef2NR"
			''' <summary>
			''' Upper-case PK, matching the column name given to the key in GetTableSchema.
			''' </summary>
			Public Shared Pk_VencimentosHorasExtraordinaria As String = "PK_VencimentosHorasExtraordinaria"
		End Structure
#End Region
	End Class
End Namespace
