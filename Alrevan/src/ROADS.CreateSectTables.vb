' Builds a set of DAO tables in the given database, each named by the caller's prefix strr
' followed by a fixed suffix such as exist1, basin1, Ditchl1, names or GuardRails.
' CreateSectTables creates the tables one after another in a fixed order. For most tables it first
' asks FindDbTable whether the table is present and drops it. It then creates a TableDef, defines
' and flags the fields, appends them in a chosen order, and appends the TableDef to the database.
' Most columns are text, with integers for indexput and some counters and booleans for a few
' switches. Runtime errors are passed over by the handler at the end, so a failure in one step
' does not stop the steps after it.
Partial Module ROADS
	''' <summary>
	''' strr is the table-name prefix and db is the open database that receives the tables; neither
	''' is reassigned here, so passing them ByRef leaves the caller's variables unchanged.
	''' </summary>
	Public Function CreateSectTables(ByRef strr As String, ByRef db As DAO.Database)
		' Any runtime error jumps to error1, whose Resume Next continues with the statement after
		' the one that failed. For example, if appending the Berma TableDef fails because that
		' name is taken, execution moves on to the SideSlope check and the existing Berma table is
		' kept as it was.
		On Error GoTo error1
		' An existing exist1 table is dropped first because appending a TableDef whose name is
		' already in use fails; every existence check in this function calls FindDbTable with an
		' empty second argument.
		If FindDbTable(strr & "exist1", "") Then
			db.TableDefs.Delete(Trim(strr & "exist1"))
		End If
		' tbl and the shared fields fld to fld3 and fldH are reused by every table below. Each
		' block assigns them new Field objects, while the objects from the previous block stay in
		' that TableDef's Fields collection.
		Dim tbl As Object
		Dim fld As DAO.Field, fld1 As DAO.Field, fld2 As DAO.Field, fld3 As DAO.Field
		Dim fldH As DAO.Field
		' CreateTableDef only builds the definition in memory; nothing reaches the database until
		' TableDefs.Append, after the fields have been appended, and DAO needs at least one field
		' by then.
		tbl = db.CreateTableDef(strr & "exist1")
		With tbl
			' st, offset and elevation are text of up to 20 characters, so numeric values are kept
			' in whatever text form the caller writes.
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("offset", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
			' dbInteger is a fixed 16-bit integer, so the size argument 4 does not widen it;
			' indexput holds values from -32768 to 32767.
			fld3 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			' Required = False lets a column be left Null, so a row can be inserted with only some
			' of its columns filled.
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			' AllowZeroLength is a text-field setting, so only the three text fields get it and
			' the numeric indexput is left out; an empty string is then stored as itself instead
			' of being rejected.
			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			' Columns take their table order from the order of appending: st, offset, elevation,
			' indexput.
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
		End With
		' Commits exist1 with its four columns before the next table is started.
		db.TableDefs.Append(tbl)

		' The same check-and-drop step, repeated before most tables below, keeps the later Append
		' from colliding with an earlier copy.
		If FindDbTable(strr & "basin1", "") Then
			db.TableDefs.Delete(Trim(strr & "basin1"))
		End If
		' basin1 repeats the exist1 columns and adds four text columns: Cover, wallblock, layers
		' and Slope.
		tbl = db.CreateTableDef(strr & "basin1")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("offset", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			' fldh is the same variable as fldH declared above because Visual Basic names are not
			' case-sensitive. These four text fields get no size, so DAO's default text size
			' applies instead of the 20 used for st, offset and elevation.
			fldh = .CreateField("Cover", DAO.DataTypeEnum.dbText)
			' fld5, fld4 and fldS are declared inside the With block, so their scope ends at End
			' With and later blocks can declare the same names again.
			Dim fld5 As DAO.Field = .CreateField("wallblock", DAO.DataTypeEnum.dbText)
			Dim fld4 As DAO.Field = .CreateField("layers", DAO.DataTypeEnum.dbText)
			Dim fldS As DAO.Field = .CreateField("Slope", DAO.DataTypeEnum.dbText)
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fldh.Required = False
			fld5.Required = False
			fld4.Required = False
			fldS.Required = False
			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fldh.AllowZeroLength = True
			fld5.AllowZeroLength = True
			fld4.AllowZeroLength = True
			fldS.AllowZeroLength = True
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fldh)
			.Fields.Append(fld5)
			.Fields.Append(fld4)
			.Fields.Append(fldS)
		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "structure1", "") Then
			db.TableDefs.Delete(Trim(strr & "structure1"))
		End If
		' structure1 has the same eight columns, types and order as basin1.
		tbl = db.CreateTableDef(strr & "structure1")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("offset", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			fldh = .CreateField("Cover", DAO.DataTypeEnum.dbText)
			Dim fld5 As DAO.Field = .CreateField("wallblock", DAO.DataTypeEnum.dbText)
			Dim fld4 As DAO.Field = .CreateField("layers", DAO.DataTypeEnum.dbText)
			Dim fldS As DAO.Field = .CreateField("Slope", DAO.DataTypeEnum.dbText)
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fldh.Required = False
			fld5.Required = False
			fld4.Required = False
			fldS.Required = False
			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fldh.AllowZeroLength = True
			fld5.AllowZeroLength = True
			fld4.AllowZeroLength = True
			fldS.AllowZeroLength = True
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fldh)
			.Fields.Append(fld5)
			.Fields.Append(fld4)
			.Fields.Append(fldS)
		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "Ditchl1", "") Then
			db.TableDefs.Delete(Trim(strr & "Ditchl1"))
		End If
		' Ditchl1 has eleven text columns and no indexput: Invert is limited to 10 characters and
		' the others to 20.
		tbl = db.CreateTableDef(strr & "Ditchl1")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("SlopL", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("SlopR", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("Dist", DAO.DataTypeEnum.dbText, 20)
			Dim fld5 As DAO.Field = .CreateField("DistF", DAO.DataTypeEnum.dbText, 20)
			Dim fld4 As DAO.Field = .CreateField("Bottom", DAO.DataTypeEnum.dbText, 20)
			Dim fldH2 As DAO.Field = .CreateField("DEPC", DAO.DataTypeEnum.dbText, 20)
			Dim fldH3 As DAO.Field = .CreateField("DEPF", DAO.DataTypeEnum.dbText, 20)
			Dim fldH4 As DAO.Field = .CreateField("DEPB", DAO.DataTypeEnum.dbText, 20)
			Dim fldInv As DAO.Field = .CreateField("Invert", DAO.DataTypeEnum.dbText, 10)

			Dim fld6 As DAO.Field = .CreateField("Dist1", DAO.DataTypeEnum.dbText, 20)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld5.Required = False
			fld4.Required = False
			fldH2.Required = False
			fldH3.Required = False
			fldH4.Required = False
			fldInv.Required = False
			fld6.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld5.AllowZeroLength = True
			fld4.AllowZeroLength = True
			fldH2.AllowZeroLength = True
			fldH3.AllowZeroLength = True
			fldH4.AllowZeroLength = True
			' Every column in this table is text, so each one, Dist1 included, gets
			' AllowZeroLength.
			fldInv.AllowZeroLength = True

			fld6.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			' fld4 (Bottom) is appended before fld5 (DistF), so the stored order is st, SlopL,
			' SlopR, Dist, Bottom, DistF, then DEPC, DEPF, DEPB, Invert and Dist1, which is not
			' the order the fields were created in.
			.Fields.Append(fld4)
			.Fields.Append(fld5)
			.Fields.Append(fldH2)
			.Fields.Append(fldH3)
			.Fields.Append(fldH4)
			.Fields.Append(fldInv)
			.Fields.Append(fld6)

		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "DitchR1", "") Then
			db.TableDefs.Delete(Trim(strr & "DitchR1"))
		End If
		' DitchR1 repeats the Ditchl1 layout column for column, including Bottom ahead of DistF.
		tbl = db.CreateTableDef(strr & "DitchR1")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("SlopL", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("SlopR", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("Dist", DAO.DataTypeEnum.dbText, 20)
			Dim fld5 As DAO.Field = .CreateField("DistF", DAO.DataTypeEnum.dbText, 20)
			Dim fld4 As DAO.Field = .CreateField("Bottom", DAO.DataTypeEnum.dbText, 20)
			Dim fldH2 As DAO.Field = .CreateField("DEPC", DAO.DataTypeEnum.dbText, 20)
			Dim fldH3 As DAO.Field = .CreateField("DEPF", DAO.DataTypeEnum.dbText, 20)
			Dim fldH4 As DAO.Field = .CreateField("DEPB", DAO.DataTypeEnum.dbText, 20)
			Dim fldInv As DAO.Field = .CreateField("Invert", DAO.DataTypeEnum.dbText, 10)

			Dim fld6 As DAO.Field = .CreateField("Dist1", DAO.DataTypeEnum.dbText, 20)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld5.Required = False
			fld4.Required = False
			fldH2.Required = False
			fldH3.Required = False
			fldH4.Required = False
			fldInv.Required = False
			fld6.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld5.AllowZeroLength = True
			fld4.AllowZeroLength = True
			fldH2.AllowZeroLength = True
			fldH3.AllowZeroLength = True
			fldH4.AllowZeroLength = True
			fldInv.AllowZeroLength = True

			fld6.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld4)
			.Fields.Append(fld5)
			.Fields.Append(fldH2)
			.Fields.Append(fldH3)
			.Fields.Append(fldH4)
			.Fields.Append(fldInv)
			.Fields.Append(fld6)

		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "Tbasin1", "") Then
			db.TableDefs.Delete(Trim(strr & "Tbasin1"))
		End If

		' Tbasin1 differs from basin1 in its seventh column, attatch, which is an integer instead
		' of the text column layers, and in giving slope an explicit size of 20.
		tbl = db.CreateTableDef(strr & "Tbasin1")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("offset", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			fldh = .CreateField("Cover", DAO.DataTypeEnum.dbText)
			Dim fld5 As DAO.Field = .CreateField("wallblock", DAO.DataTypeEnum.dbText)
			Dim fld4 As DAO.Field = .CreateField("attatch", DAO.DataTypeEnum.dbInteger)
			Dim fldS As DAO.Field = .CreateField("slope", DAO.DataTypeEnum.dbText, 20)
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fldh.Required = False
			fld5.Required = False
			fld4.Required = False
			fldS.Required = False
			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fldh.AllowZeroLength = True
			fld5.AllowZeroLength = True
			' attatch is numeric, so it is marked not Required but gets no AllowZeroLength
			' setting, just like indexput.
			fldS.AllowZeroLength = True
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fldh)
			.Fields.Append(fld5)
			.Fields.Append(fld4)
			.Fields.Append(fldS)
		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "Tstructure1", "") Then
			db.TableDefs.Delete(Trim(strr & "Tstructure1"))
		End If

		' Tstructure1 is Tbasin1 with a ninth text column, layer, appended last.
		tbl = db.CreateTableDef(strr & "Tstructure1")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("offset", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("elevation", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			fldh = .CreateField("Cover", DAO.DataTypeEnum.dbText)
			Dim fld5 As DAO.Field = .CreateField("wallblock", DAO.DataTypeEnum.dbText)
			Dim fld4 As DAO.Field = .CreateField("attatch", DAO.DataTypeEnum.dbInteger)
			Dim fldS As DAO.Field = .CreateField("slope", DAO.DataTypeEnum.dbText, 20)
			Dim fldL As DAO.Field = .CreateField("layer", DAO.DataTypeEnum.dbText)
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fldh.Required = False
			fld5.Required = False
			fld4.Required = False
			fldS.Required = False
			fldL.Required = False
			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fldh.AllowZeroLength = True
			fld5.AllowZeroLength = True
			fldS.AllowZeroLength = True
			fldL.AllowZeroLength = True
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fldh)
			.Fields.Append(fld5)
			.Fields.Append(fld4)
			.Fields.Append(fldS)
			.Fields.Append(fldL)
		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "names", "") Then
			db.TableDefs.Delete(Trim(strr & "names"))
		End If

		' names mixes column kinds: four dslope and four sslope text columns, the 5-character
		' texts LT, RT and Hide1, the integers Closure and ClosureR, and the booleans Freeze and
		' UpdateSect.
		tbl = db.CreateTableDef(strr & "names")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("name", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			Dim fld4 As DAO.Field = .CreateField("dslopeLC", DAO.DataTypeEnum.dbText, 20)
			Dim fld5 As DAO.Field = .CreateField("dslopeLF", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("dslopeRC", DAO.DataTypeEnum.dbText, 20)
			Dim fldH2 As DAO.Field = .CreateField("dslopeRF", DAO.DataTypeEnum.dbText, 20)

			Dim fldH3 As DAO.Field = .CreateField("sslopeLC", DAO.DataTypeEnum.dbText, 20)
			fldH = .CreateField("sslopeLF", DAO.DataTypeEnum.dbText, 20)
			Dim fldH4 As DAO.Field = .CreateField("sslopeRC", DAO.DataTypeEnum.dbText, 20)
			Dim fldH5 As DAO.Field = .CreateField("sslopeRF", DAO.DataTypeEnum.dbText, 20)

			Dim fldT As DAO.Field = .CreateField("LT", DAO.DataTypeEnum.dbText, 5)
			Dim fldT0 As DAO.Field = .CreateField("RT", DAO.DataTypeEnum.dbText, 5)
			Dim fldT1 As DAO.Field = .CreateField("Hide1", DAO.DataTypeEnum.dbText, 5)
			Dim fldT3 As DAO.Field = .CreateField("Closure", DAO.DataTypeEnum.dbInteger)
			Dim fldT3R As DAO.Field = .CreateField("ClosureR", DAO.DataTypeEnum.dbInteger)
			Dim fldT2 As DAO.Field = .CreateField("Freeze", DAO.DataTypeEnum.dbBoolean)
			Dim fldT4 As DAO.Field = .CreateField("UpdateSect", DAO.DataTypeEnum.dbBoolean)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld5.Required = False
			fld4.Required = False
			fldH2.Required = False
			fldH3.Required = False
			fldH.Required = False
			fldH4.Required = False
			fldH5.Required = False
			fldT.Required = False
			fldT0.Required = False
			fldT1.Required = False
			fldT3.Required = False
			fldT3R.Required = False
			fldT2.Required = False
			fldT4.Required = False

			' fld2 (indexput) and the integer and boolean fields are left out here because
			' AllowZeroLength applies only to text columns.
			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld5.AllowZeroLength = True
			fld4.AllowZeroLength = True
			fldH2.AllowZeroLength = True
			fldH3.AllowZeroLength = True
			fldH.AllowZeroLength = True
			fldH4.AllowZeroLength = True
			fldH5.AllowZeroLength = True
			fldT.AllowZeroLength = True
			fldT0.AllowZeroLength = True
			fldT1.AllowZeroLength = True

			' fld3 is appended after fld4 and fld5, so the stored order is dslopeLC, dslopeLF,
			' dslopeRC, dslopeRF; the sslope fields likewise end up as LC, LF, RC, RF.
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld4)
			.Fields.Append(fld5)
			.Fields.Append(fld3)
			.Fields.Append(fldH2)
			.Fields.Append(fldH3)
			.Fields.Append(fldH)
			.Fields.Append(fldH4)
			.Fields.Append(fldH5)
			.Fields.Append(fldT)
			.Fields.Append(fldT0)
			.Fields.Append(fldT1)
			.Fields.Append(fldT3)
			.Fields.Append(fldT3R)
			.Fields.Append(fldT2)
			.Fields.Append(fldT4)

		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "Tnames", "") Then
			db.TableDefs.Delete(Trim(strr & "Tnames"))
		End If
		' Tnames follows the names pattern with eight text slop columns, slopa to slopd and slopa1
		' to slopd1, stored in that order. It adds a 28-character Range column and has no flag or
		' boolean columns.
		tbl = db.CreateTableDef(strr & "Tnames")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("name", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			Dim fld4 As DAO.Field = .CreateField("slopa", DAO.DataTypeEnum.dbText, 20)
			Dim fld5 As DAO.Field = .CreateField("slopb", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("slopc", DAO.DataTypeEnum.dbText, 20)
			Dim fldH2 As DAO.Field = .CreateField("slopd", DAO.DataTypeEnum.dbText, 20)

			Dim fldH3 As DAO.Field = .CreateField("slopa1", DAO.DataTypeEnum.dbText, 20)
			fldH = .CreateField("slopb1", DAO.DataTypeEnum.dbText, 20)
			Dim fldH4 As DAO.Field = .CreateField("slopc1", DAO.DataTypeEnum.dbText, 20)
			Dim fldH5 As DAO.Field = .CreateField("slopd1", DAO.DataTypeEnum.dbText, 20)
			Dim fldD1 As DAO.Field = .CreateField("Range", DAO.DataTypeEnum.dbText, 28)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld4.Required = False
			fld5.Required = False
			fld3.Required = False
			fldH2.Required = False
			fldH3.Required = False
			fldH.Required = False
			fldH4.Required = False
			fldH5.Required = False
			fldD1.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld4.AllowZeroLength = True
			fld5.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fldH2.AllowZeroLength = True
			fldH3.AllowZeroLength = True
			fldH.AllowZeroLength = True
			fldH4.AllowZeroLength = True
			fldH5.AllowZeroLength = True
			fldD1.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld4)
			.Fields.Append(fld5)
			.Fields.Append(fld3)
			.Fields.Append(fldH2)
			.Fields.Append(fldH3)
			.Fields.Append(fldH)
			.Fields.Append(fldH4)
			.Fields.Append(fldH5)
			.Fields.Append(fldD1)

		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "TGeo", "") Then
			db.TableDefs.Delete(Trim(strr & "TGeo"))
		End If
		' TGeo is the smallest table here: a 20-character geo text per st, plus indexput.
		tbl = db.CreateTableDef(strr & "TGeo")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("geo", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
		End With
		db.TableDefs.Append(tbl)

		' No FindDbTable check comes before this table. If a Berma table is already present, the
		' Append below raises an error and the handler resumes with the SideSlope block, leaving
		' the existing table as it was.
		tbl = db.CreateTableDef(strr & "Berma")
		With tbl
			' After st come twelve text columns in four groups of width, hieght and slope,
			' prefixed lc, rc, lf and rf in that appended order.
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("lcwidth", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("lchieght", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("lcslope", DAO.DataTypeEnum.dbText, 20)
			Dim fld0 As DAO.Field = .CreateField("rcwidth", DAO.DataTypeEnum.dbText, 20)
			Dim fld00 As DAO.Field = .CreateField("rchieght", DAO.DataTypeEnum.dbText, 20)
			Dim fld000 As DAO.Field = .CreateField("rcslope", DAO.DataTypeEnum.dbText, 20)

			Dim fldH3 As DAO.Field = .CreateField("lfwidth", DAO.DataTypeEnum.dbText, 20)
			fldH = .CreateField("lfhieght", DAO.DataTypeEnum.dbText, 20)
			Dim fldH2 As DAO.Field = .CreateField("lfslope", DAO.DataTypeEnum.dbText, 20)
			Dim fldH4 As DAO.Field = .CreateField("rfwidth", DAO.DataTypeEnum.dbText, 20)
			Dim fldH5 As DAO.Field = .CreateField("rfhieght", DAO.DataTypeEnum.dbText, 20)
			Dim fldD1 As DAO.Field = .CreateField("rfslope", DAO.DataTypeEnum.dbText, 20)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fld000.Required = False

			fldH3.Required = False
			fldH.Required = False
			fldH2.Required = False
			fldH4.Required = False
			fldH5.Required = False
			fldD1.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld0.AllowZeroLength = True
			fld00.AllowZeroLength = True
			fld000.AllowZeroLength = True

			fldH3.AllowZeroLength = True
			fldH.AllowZeroLength = True
			fldH2.AllowZeroLength = True
			fldH4.AllowZeroLength = True
			fldH5.AllowZeroLength = True
			fldD1.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fld000)

			.Fields.Append(fldH3)
			.Fields.Append(fldH)
			.Fields.Append(fldH2)
			.Fields.Append(fldH4)
			.Fields.Append(fldH5)
			.Fields.Append(fldD1)

		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "SideSlope", "") Then
			db.TableDefs.Delete(Trim(strr & "SideSlope"))
		End If
		' height allows 40 characters, twice the width of the other text columns; indexput is the
		' only numeric column and so the only one without AllowZeroLength.
		tbl = db.CreateTableDef(strr & "SideSlope")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("height", DAO.DataTypeEnum.dbText, 40)
			fld2 = .CreateField("LCut", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("LFill", DAO.DataTypeEnum.dbText, 20)
			Dim fld0 As DAO.Field = .CreateField("RCut", DAO.DataTypeEnum.dbText, 20)
			Dim fld00 As DAO.Field = .CreateField("RFill", DAO.DataTypeEnum.dbText, 20)
			Dim fld000 As DAO.Field = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fld000.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld0.AllowZeroLength = True
			fld00.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fld000)

		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "Utilities", "") Then
			db.TableDefs.Delete(Trim(strr & "Utilities"))
		End If
		' Utilities has the same shape as SideSlope: st, a 40-character name1, four 20-character
		' text values and a final indexput.
		tbl = db.CreateTableDef(strr & "Utilities")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("name1", DAO.DataTypeEnum.dbText, 40)
			fld2 = .CreateField("offset", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("ilevel", DAO.DataTypeEnum.dbText, 20)
			Dim fld0 As DAO.Field = .CreateField("depth", DAO.DataTypeEnum.dbText, 20)
			Dim fld00 As DAO.Field = .CreateField("diam", DAO.DataTypeEnum.dbText, 20)
			Dim fld000 As DAO.Field = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fld000.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld0.AllowZeroLength = True
			fld00.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fld000)

		End With
		db.TableDefs.Append(tbl)

		If FindDbTable(strr & "Land", "") Then
			db.TableDefs.Delete(Trim(strr & "Land"))
		End If

		' Land has seven text columns and no indexput, so every field gets AllowZeroLength, EWeleR
		' included.
		tbl = db.CreateTableDef(strr & "Land")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("nameL", DAO.DataTypeEnum.dbText, 40)
			fld2 = .CreateField("nameR", DAO.DataTypeEnum.dbText, 40)
			fld3 = .CreateField("DeleL", DAO.DataTypeEnum.dbText, 20)
			Dim fld0 As DAO.Field = .CreateField("DeleR", DAO.DataTypeEnum.dbText, 20)
			Dim fld00 As DAO.Field = .CreateField("EWeleL", DAO.DataTypeEnum.dbText, 20)
			Dim fld000 As DAO.Field = .CreateField("EWeleR", DAO.DataTypeEnum.dbText, 20)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fld000.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld0.AllowZeroLength = True
			fld00.AllowZeroLength = True
			fld000.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fld000)

		End With
		db.TableDefs.Append(tbl)

		' Beside is also created without an existence check, so a name collision takes the error
		' path described for Berma.
		tbl = db.CreateTableDef(strr & "Beside")
		With tbl
			fld1 = .CreateField("distcl", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("distfl", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("distcr", DAO.DataTypeEnum.dbText, 20)
			Dim fld0 As DAO.Field = .CreateField("distfr", DAO.DataTypeEnum.dbText, 20)
			Dim fld00 As DAO.Field = .CreateField("dhcl", DAO.DataTypeEnum.dbText, 20)
			Dim fld000 As DAO.Field = .CreateField("dhfl", DAO.DataTypeEnum.dbText, 20)
			fldh = .CreateField("dhcr", DAO.DataTypeEnum.dbText, 20)
			Dim fldh1 As DAO.Field = .CreateField("dhfr", DAO.DataTypeEnum.dbText, 20)
			Dim fldw1 As DAO.Field = .CreateField("wcl", DAO.DataTypeEnum.dbText, 20)
			Dim fldw2 As DAO.Field = .CreateField("wfl", DAO.DataTypeEnum.dbText, 20)
			Dim fldw3 As DAO.Field = .CreateField("wcr", DAO.DataTypeEnum.dbText, 20)
			Dim fldw4 As DAO.Field = .CreateField("wfr", DAO.DataTypeEnum.dbText, 20)
			Dim fldsc As DAO.Field = .CreateField("slpcl", DAO.DataTypeEnum.dbText, 20)
			Dim fldsf As DAO.Field = .CreateField("slpfl", DAO.DataTypeEnum.dbText, 20)
			Dim fldsr As DAO.Field = .CreateField("slpcr", DAO.DataTypeEnum.dbText, 20)
			Dim fldsl As DAO.Field = .CreateField("slpfr", DAO.DataTypeEnum.dbText, 20)
			' st is created last and appended last, so here it is the final column rather than the
			' first as in the other tables keyed by st.
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)

			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fld000.Required = False
			fldh.Required = False
			fldh1.Required = False
			fldw1.Required = False
			fldw2.Required = False
			fldw3.Required = False
			fldw4.Required = False
			fld.Required = False

			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld0.AllowZeroLength = True
			fld00.AllowZeroLength = True
			fld000.AllowZeroLength = True
			fldh.AllowZeroLength = True
			fldh1.AllowZeroLength = True
			fldw1.AllowZeroLength = True
			fldw2.AllowZeroLength = True
			fldw3.AllowZeroLength = True
			fldw4.AllowZeroLength = True
			fldsc.AllowZeroLength = True
			fldsf.AllowZeroLength = True
			fldsr.AllowZeroLength = True
			fldsl.AllowZeroLength = True
			fld.AllowZeroLength = True

			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fld000)
			.Fields.Append(fldh)
			.Fields.Append(fldh1)
			.Fields.Append(fldw1)
			.Fields.Append(fldw2)
			.Fields.Append(fldw3)
			.Fields.Append(fldw4)
			.Fields.Append(fldsc)
			.Fields.Append(fldsf)
			.Fields.Append(fldsr)
			.Fields.Append(fldsl)

			.Fields.Append(fld)

		End With
		db.TableDefs.Append(tbl)

		' layers has no st column. Each row has a 30-character nameL and color, the integers
		' visible, typeL, indexput, reportV and numLayer, and the text cDepth and fDepth.
		tbl = db.CreateTableDef(strr & "layers")
		With tbl
			Dim fld5 As DAO.Field = .CreateField("nameL", DAO.DataTypeEnum.dbText, 30)
			Dim fld6 As DAO.Field = .CreateField("visible", DAO.DataTypeEnum.dbInteger, 4)
			fld = .CreateField("typeL", DAO.DataTypeEnum.dbInteger, 4)
			fld3 = .CreateField("color", DAO.DataTypeEnum.dbText, 30)
			Dim fld0 As DAO.Field = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			Dim fld00 As DAO.Field = .CreateField("cDepth", DAO.DataTypeEnum.dbText, 20)
			Dim fld000 As DAO.Field = .CreateField("fDepth", DAO.DataTypeEnum.dbText, 20)
			Dim fldV As DAO.Field = .CreateField("reportV", DAO.DataTypeEnum.dbInteger, 4)
			Dim fldL As DAO.Field = .CreateField("numLayer", DAO.DataTypeEnum.dbInteger, 4)
			fld5.Required = False
			fld6.Required = False
			fld.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fld000.Required = False
			fldV.Required = False
			fldL.Required = False

			' Only nameL and color get AllowZeroLength; cDepth and fDepth are also text but keep
			' whatever default the engine gives that setting.
			fld5.AllowZeroLength = True
			fld3.AllowZeroLength = True
			.Fields.Append(fld5)
			.Fields.Append(fld6)
			.Fields.Append(fld)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fld000)
			.Fields.Append(fldV)
			.Fields.Append(fldL)
		End With
		db.TableDefs.Append(tbl)

		' sectLayers uses the same nameL width (30) and integer typeL as layers, so values from
		' layers can be stored here against an st, offset and elev without being cut off.
		tbl = db.CreateTableDef(strr & "sectLayers")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("offset", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("elev", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("slope", DAO.DataTypeEnum.dbText, 20)
			Dim fld0 As DAO.Field = .CreateField("nameL", DAO.DataTypeEnum.dbText, 30)
			Dim fld00 As DAO.Field = .CreateField("typeL", DAO.DataTypeEnum.dbInteger, 4)

			' fldINT and fldInt below are the same variable, since Visual Basic names are not
			' case-sensitive.
			Dim fldINT As DAO.Field = .CreateField("indexput", DAO.DataTypeEnum.dbInteger, 4)
			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fldInt.Required = False
			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld0.AllowZeroLength = True
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fldInt)

		End With
		db.TableDefs.Append(tbl)
		' slopeLayer has st and a 30-character nameL around four slope text columns; EslopeRC
		' allows 40 characters and the others 20.
		tbl = db.CreateTableDef(strr & "slopeLayer")
		With tbl
			fld = .CreateField("st", DAO.DataTypeEnum.dbText, 20)

			Dim fld0 As DAO.Field = .CreateField("nameL", DAO.DataTypeEnum.dbText, 30)

			fld1 = .CreateField("EslopeLC", DAO.DataTypeEnum.dbText, 20)
			Dim fld00 As DAO.Field = .CreateField("EslopeLF", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("EslopeRC", DAO.DataTypeEnum.dbText, 40)
			fld2 = .CreateField("EslopeRF", DAO.DataTypeEnum.dbText, 20)
			fld.Required = False
			fld.AllowZeroLength = True
			fld0.Required = False
			fld0.AllowZeroLength = True

			' With a default of "0", a row added without these four columns gets the text 0 in
			' them instead of Null; the defaults are strings because the columns are text.
			fld1.DefaultValue = "0"
			fld00.DefaultValue = "0"
			fld3.DefaultValue = "0"
			fld2.DefaultValue = "0"

			' nameL is appended last, after the four slope columns, even though it was created
			' second.
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld00)
			.Fields.Append(fld3)
			.Fields.Append(fld2)
			.Fields.Append(fld0)

		End With
		db.TableDefs.Append(tbl)

		' SuperLeaders has no st column: it holds a 4-character Segment, the integers Leader and
		' Conform, and a 5-character Side, with Conform appended before Side.
		tbl = db.CreateTableDef(strr & "SuperLeaders")
		With tbl
			fld = .CreateField("Segment", DAO.DataTypeEnum.dbText, 4)
			fld1 = .CreateField("Leader", DAO.DataTypeEnum.dbInteger, 4)
			fld3 = .CreateField("Conform", DAO.DataTypeEnum.dbInteger, 4)
			fld2 = .CreateField("Side", DAO.DataTypeEnum.dbText, 5)
			fld.Required = False
			fld1.Required = False
			fld3.Required = False
			fld2.Required = False
			fld.AllowZeroLength = True
			fld2.AllowZeroLength = True
			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld3)
			.Fields.Append(fld2)
		End With
		db.TableDefs.Append(tbl)

		' GuardRails uses Station instead of st for its first column, followed by three groups of
		' offset, dh and slope text columns.
		tbl = db.CreateTableDef(strr & "GuardRails")
		With tbl
			fld = .CreateField("Station", DAO.DataTypeEnum.dbText, 20)
			fld1 = .CreateField("offset1", DAO.DataTypeEnum.dbText, 20)
			fld2 = .CreateField("dh1", DAO.DataTypeEnum.dbText, 20)
			fld3 = .CreateField("slope1", DAO.DataTypeEnum.dbText, 20)
			Dim fld0 As DAO.Field = .CreateField("offset2", DAO.DataTypeEnum.dbText, 20)
			Dim fld00 As DAO.Field = .CreateField("dh2", DAO.DataTypeEnum.dbText, 20)
			Dim fld000 As DAO.Field = .CreateField("slope2", DAO.DataTypeEnum.dbText, 20)

			Dim fldw1 As DAO.Field = .CreateField("offset3", DAO.DataTypeEnum.dbText, 20)
			Dim fldw2 As DAO.Field = .CreateField("dh3", DAO.DataTypeEnum.dbText, 20)
			Dim fldw3 As DAO.Field = .CreateField("slope3", DAO.DataTypeEnum.dbText, 20)
			' show is the only boolean column in this table. The separate slope and height text
			' columns come after it in the append order.
			Dim fldBO As DAO.Field = .CreateField("show", DAO.DataTypeEnum.dbBoolean)

			Dim fldSS As DAO.Field = .CreateField("slope", DAO.DataTypeEnum.dbText, 20)
			Dim fldA0 As DAO.Field = .CreateField("height", DAO.DataTypeEnum.dbText, 20)

			fld.Required = False
			fld1.Required = False
			fld2.Required = False
			fld3.Required = False
			fld0.Required = False
			fld00.Required = False
			fld000.Required = False

			fldw1.Required = False
			fldw2.Required = False
			fldw3.Required = False
			fldBO.Required = False

			fldSS.Required = False
			fldA0.Required = False

			fld.AllowZeroLength = True
			fld1.AllowZeroLength = True
			fld2.AllowZeroLength = True
			fld3.AllowZeroLength = True
			fld0.AllowZeroLength = True
			fld00.AllowZeroLength = True
			fld000.AllowZeroLength = True

			fldw1.AllowZeroLength = True
			fldw2.AllowZeroLength = True
			fldw3.AllowZeroLength = True
			fldBO.AllowZeroLength = True

			fldSS.AllowZeroLength = True
			fldA0.AllowZeroLength = True

			.Fields.Append(fld)
			.Fields.Append(fld1)
			.Fields.Append(fld2)
			.Fields.Append(fld3)
			.Fields.Append(fld0)
			.Fields.Append(fld00)
			.Fields.Append(fld000)

			.Fields.Append(fldw1)
			.Fields.Append(fldw2)
			.Fields.Append(fldw3)
			.Fields.Append(fldBO)

			.Fields.Append(fldSS)
			.Fields.Append(fldA0)

		End With
		db.TableDefs.Append(tbl)

		' A normal run leaves here so the handler below runs only when an error sends control to
		' it.
		Exit Function
' The handler takes every runtime error raised while it is active. Resume Next returns to the
' statement after the one that failed, and the error is not passed on to the caller.
error1:
		Dim currentError = 0
		Resume Next
	End Function

End Module
