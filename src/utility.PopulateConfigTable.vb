' Recomputes the stored amounts for one report in the EFASS_CONFIG table. It first zeroes every
' amount column for the report, then reads the report's rows in seq_no order, skipping rows whose
' RPTTYPE is 'C'. For each row it turns rptcode and fld0 to fld7 into queries or ready numbers
' according to RPTTYPE, and evaluates them. Each result is written back into rptAmt or Amt0 to
' Amt7, keyed by S_N. Three connections stay open together: SQLCmd holds the reader, SQLCmdEx runs
' scalar queries and updates, and the ODBC one sits beside them. GetTotals(rpt) runs last.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Data.Odbc
Partial Module utility

   ''' <summary>
   ''' rpt selects the EFASS_CONFIG rows, and on L rows the value "MBR400" picks a different
   ''' selection builder. glib is passed unchanged to every helper that builds or rewrites query
   ''' text.
   ''' </summary>
   Public Function PopulateConfigTable(ByVal rpt As String, ByVal glib As String)
      ' ObjAmt is an Object because it holds database scalars, text numbers and doubles in turn.
      ' Option Strict Off lets the later comparisons and additions on it bind at run time.
      Dim ObjAmt As Object = 0
      ' Running sum of the columns already computed for the current row. It is reset per row and
      ' is what a "%total%" column stores.
      Dim DomValue As Double
      Dim fldName As String
      Dim I, J As Integer
      Dim SQLCmd As System.Data.OleDb.OleDbCommand
      Dim ODBCCmd As System.Data.Odbc.OdbcCommand
      Dim SQLCmdEx As System.Data.OleDb.OleDbCommand
      ' Only indexes 0 to 7 are ever filled, feeding Amt0 to Amt7 through the loop that writes the
      ' columns.
      Dim fld(10) As String
      Dim drv As System.Data.OleDb.OleDbDataReader
      Dim selectionStr As String
      Dim rpttype As String

      Dim strSql As String

      Dim cbn As Long
      Dim cnb As Double

      Dim ex As System.Exception

      Dim useODBC As Boolean
      Try
         ODBCCmd = New System.Data.Odbc.OdbcCommand
         ODBCCmd.Connection = New System.Data.Odbc.OdbcConnection(global_odbc_str)

         ODBCCmd.CommandTimeout = 1000000

         ' A failed open is retried once. A second failure goes to the outer Catch, which aborts
         ' the whole run.
         Try
            ODBCCmd.Connection.Open()
         Catch ex
            ODBCCmd.Connection.Open()
         End Try

         ' A separate OLE DB connection for scalar queries and updates, so that SQLCmd's
         ' connection is left holding only the open data reader.
         SQLCmdEx = New System.Data.OleDb.OleDbCommand
         SQLCmdEx.Connection = New System.Data.OleDb.OleDbConnection(global_cnn_str)
         SQLCmdEx.CommandTimeout = 10000
         SQLCmdEx.Connection.Open()

         SQLCmd = New System.Data.OleDb.OleDbCommand

         With SQLCmd
            .Connection = New System.Data.OleDb.OleDbConnection(global_cnn_str)
            .Connection.Open()
            .CommandTimeout = 10000

            'Update EFASS_CONFIG in working library to set all amounts=0
            strSql = "update EFASS_CONFIG SET " & _
               " rptAMT = 0, CBNAMT = 0"
            ' Extends the statement to "... rptAMT = 0, CBNAMT = 0, AMT0 = 0, ..., AMT7 = 0".
            ' Every amount column starts from zero before any row is recomputed.
            For J = 0 To 7
               strSql = strSql & ", AMT" & J.ToString.Trim & " = 0"
            Next J
            strSql = strSql & " WHERE RPT = ?"

            .CommandText = strSql
            ' A null rpt is sent as an empty string. The parameter fills the positional ?
            ' placeholder.
            .Parameters.AddWithValue("@rpt", If(rpt, ""))
            .ExecuteNonQuery()

            'Get rows for specified report from EFASS_CONFIG in working library
            .CommandText = "SELECT * FROM EFASS_CONFIG" & _
               " WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"

            ' The @rpt parameter added above stays in SQLCmd.Parameters, so the ? in this SELECT
            ' binds the same report value.
            drv = .ExecuteReader()
         End With

         If drv.HasRows Then
            Dim signX As String

            While drv.Read
               I = 1
               signX = ""
               ' An RPTTYPE not listed here keeps I = 1. strSql, fld(0) and useODBC are then left
               ' as the previous row set them.
               Select Case drv.Item("RPTTYPE")
                  Case "L" 'Density list
                     ' For MBR400 the selection text is built by GetSelection400 and then passed
                     ' through processSQLString. Other reports use GetSelectionCrit only.
                     If rpt = "MBR400" Then
                        strSql = GetSelection400(drv.Item("rptcode"), glib)
                        strSql = processSQLString(strSql, glib)
                     Else
                        strSql = GetSelectionCrit(drv.Item("rptcode"), glib)
                     End If
                     I = 0
                     useODBC = True
                  Case "LP"
                     ' LP and LN reuse the L criteria and append a filter on the sign of scbal +
                     ' scsuma, positive here and negative in LN.
                     strSql = GetSelectionCrit(drv.Item("rptcode"), glib) & " and (scbal + scsuma) > 0 "
                     I = 0
                     useODBC = True
                  Case "LN"
                     strSql = GetSelectionCrit(drv.Item("rptcode"), glib) & " and (scbal + scsuma) < 0 "
                     I = 0
                     useODBC = True
                  ' L+ and L- run the same query as a plain L row. signX then clamps the result at
                  ' the sign check below.
                  Case "L+"
                     strSql = GetSelectionCrit(drv.Item("rptcode"), glib)
                     I = 0
                     signX = "+"
                     useODBC = True
                  Case "L-"
                     strSql = GetSelectionCrit(drv.Item("rptcode"), glib)
                     I = 0
                     useODBC = True
                     signX = "-"
                  Case "L2" 'Condensed Density list
                     strSql = GetSelectionCrit(drv.Item("rptcode"), glib)
                     useODBC = True

                     ' With I = 1 the row writes rptAmt and Amt0, and Amt0 comes from fld0 after
                     ' processSQLString.
                     I = 1
                     For J = 0 To I - 1
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = ""
                        Else
                           fld(J) = drv.Item("fld" & CStr(J).Trim)
                           fld(J) = processSQLString(fld(J), glib)
                        End If
                     Next
                  Case "R"
                     ' R rows build both the rptAmt query and the Amt0 query with GetSelectionSql,
                     ' the latter from fld0.
                     strSql = GetSelectionSql(drv.Item("rptcode"), glib)
                     useODBC = True
                     I = 1

                     For J = 0 To I - 1
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = ""
                        Else
                           fld(J) = GetSelectionSql(drv.Item("fld" & CStr(J).Trim), glib)
                        End If
                     Next
                  Case "T"
                     useODBC = True
                     I = 8
                     ' fld0 is an extra criterion for the rptcode total. fld1 to fld7 fill fld(0)
                     ' to fld(6), and a blank or null field gives an empty string, which stores 0.
                     ' fld(7) has no field, so Amt7 stores 0.
                     fld(I - 1) = ""
                     If Convert.IsDBNull(drv.Item("fld0")) Then
                        strSql = GetSelectionCritTrans(drv.Item("rptcode"), glib, "")
                     Else
                        strSql = GetSelectionCritTrans(drv.Item("rptcode"), glib, drv.Item("fld0"))
                     End If
                     For J = 1 To I - 1
                        ' Or does not short-circuit, but DBNull.ToString returns an empty string.
                        ' A null field therefore passes both tests without raising an error.
                        If Convert.IsDBNull(drv.Item("fld" & J)) Or drv.Item("fld" & J).ToString.Trim = "" Then
                           fld(J - 1) = ""
                        Else
                           fld(J - 1) = GetSelectionCritTrans(drv.Item("rptcode"), glib, drv.Item("fld" & J))
                        End If
                     Next
                  Case "A"
                     selectionStr = drv.Item("rptcode")

                     ' rptcode is sliced by fixed position: characters 0-3, 5-10 and 12-14, with
                     ' positions 4 and 11 skipped. For a code shaped "aaaa.bbbbbb.ccc" this gives
                     ' aaaa, bbbbbb and ccc. A code shorter than 15 characters makes Substring
                     ' throw, and the outer Catch then stops all remaining rows.
                     strSql = "Select sum((scbal + scsuma)/100) from %db%.scpf where scab = '" & selectionStr.Substring(0, 4) & "' and scan = '" & selectionStr.Substring(5, 6) & "' and scas = '" & selectionStr.Substring(12, 3) & "'"
                     strSql = processSQLString(strSql, glib)
                     I = 0
                     useODBC = True
                  Case "BA"
                     selectionStr = drv.Item("rptcode")
                     ' BA matches only scan, using the trimmed rptcode.
                     strSql = "Select sum((scbal + scsuma)/100) from %db%.scpf where scan = '" & selectionStr.Trim & "'"
                     strSql = processSQLString(strSql, glib)
                     I = 0
                     useODBC = True
                  ' V rows store rptcode itself as the number for rptAmt. Each non-null fld column
                  ' also receives the rptcode value rather than its own text, and a null fld
                  ' column stores 0.
                  Case "V"
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        selectionStr = "0"
                     Else
                        selectionStr = drv.Item("rptcode")
                     End If
                     strSql = selectionStr

                     I = 8
                     For J = 0 To I - 1
                        fldName = "FLD" & CStr(J)
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = "0"
                        Else
                           fld(J) = selectionStr
                        End If
                     Next
                     useODBC = False
                  Case "FA"
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        strSql = "0"
                     Else
                        ' The criteria text plus " GROUP by scccy " goes to GetDOMValue, and the
                        ' result is turned into text with CDbl(...).ToString(). The write loop
                        ' then treats that text as a ready number. Empty criteria or a null
                        ' rptcode give "0".
                        strSql = GetSelectionCritDOM(drv.Item("rptcode"), drv.Item("RPTTYPE"), glib)
                        If strSql = "" Then
                           strSql = "0"
                        Else
                           selectionStr = strSql & " GROUP by scccy "
                           strSql = CDbl(GetDOMValue(selectionStr, glib)).ToString()
                        End If
                     End If

                     I = 8
                     For J = 0 To I - 1
                        fldName = "FLD" & CStr(J)
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = "0"
                        Else
                           selectionStr = GetSelectionCritDOM(drv.Item(fldName), drv.Item("RPTTYPE"), glib)

                           If selectionStr = "" Then
                              fld(J) = "0"
                           Else
                              selectionStr = selectionStr & " GROUP by scccy "
                              fld(J) = CDbl( _
                                          GetDOMValue(selectionStr, glib)).ToString()
                           End If
                        End If
                     Next
                     useODBC = False
                  Case "F", "F+", "F-"
                     ' F, F+ and F- share one computation. Only signX differs, and it clamps
                     ' negative results to 0 for F+ and positive results to 0 for F-.
                     If drv.Item("RPTTYPE") = "F+" Then
                        signX = "+"
                     End If
                     If drv.Item("RPTTYPE") = "F-" Then
                        signX = "-"
                     End If
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        strSql = "0"
                     Else
                        strSql = GetSelectionCritDOM(drv.Item("rptcode"), drv.Item("RPTTYPE"), glib)
                        If strSql = "" Then
                           strSql = "0"
                        Else
                           selectionStr = strSql & " GROUP by scccy "
                           strSql = CDbl(GetDOMValue(selectionStr, glib)).ToString()
                        End If
                     End If

                     I = 8
                     For J = 0 To I - 1
                        fldName = "FLD" & CStr(J)
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = "0"
                        Else
                           selectionStr = GetSelectionCritDOM(drv.Item(fldName), drv.Item("RPTTYPE"), glib)

                           If selectionStr = "" Then
                              fld(J) = "0"
                           Else
                              selectionStr = selectionStr & " GROUP by scccy "
                              fld(J) = CDbl( _
                                          GetDOMValue(selectionStr, glib)).ToString()
                           End If
                        End If
                     Next
                     useODBC = False
                  Case "FT"
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        strSql = "0"
                     Else
                        ' FT uses the transaction builder with a fixed extra condition. The
                        ' %interestcurrentmonthrange% placeholder in it is left for the downstream
                        ' helpers.
                        strSql = GetSelectionCritDOMTrans(drv.Item("rptcode"), glib, "satcd = '920' and sapod %interestcurrentmonthrange%")
                        If strSql = "" Then
                           strSql = "0"
                        Else
                           selectionStr = strSql & " GROUP by scccy "
                           strSql = CDbl(GetDOMValue(selectionStr, glib)).ToString()
                        End If
                     End If

                     I = 8
                     For J = 0 To I - 1
                        fldName = "FLD" & CStr(J)
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = "0"
                        Else
                           selectionStr = GetSelectionCritDOMTrans(drv.Item(fldName), glib, "satcd = '920' and sapod %interestcurrentmonthrange%")

                           If selectionStr = "" Then
                              fld(J) = "0"
                           Else
                              selectionStr = selectionStr & " GROUP by scccy "
                              fld(J) = CDbl( _
                                          GetDOMValue(selectionStr, glib)).ToString()
                           End If
                        End If
                     Next
                     useODBC = False
                  Case "FP"
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        strSql = "0"
                     Else
                        strSql = GetSelectionCritDOM(drv.Item("rptcode"), drv.Item("RPTTYPE"), glib)
                        If strSql = "" Then
                           strSql = "0"
                        Else
                           selectionStr = strSql & " GROUP by scccy "
                           strSql = CDbl(GetDOMValue(selectionStr, glib)).ToString()
                        End If
                     End If

                     I = 8
                     For J = 0 To I - 1
                        fldName = "FLD" & CStr(J)
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = "0"
                        Else
                           selectionStr = GetSelectionCritDOM(drv.Item(fldName), drv.Item("RPTTYPE"), glib)
                           If selectionStr = "" Then
                              fld(J) = "0"
                           Else
                              ' In FP rows only the fld columns get the positive-balance filter;
                              ' the rptcode total at 289 is unfiltered. FN rows below filter both.
                              selectionStr = selectionStr & " and (scbal + scsuma) > 0 " & " GROUP by scccy "
                              fld(J) = CDbl( _
                                          GetDOMValue(selectionStr, glib)).ToString()
                           End If
                        End If
                     Next
                     useODBC = False
                  Case "FN"
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        strSql = "0"
                     Else
                        strSql = GetSelectionCritDOM(drv.Item("rptcode"), drv.Item("RPTTYPE"), glib)
                        If strSql = "" Then
                           strSql = "0"
                        Else
                           selectionStr = strSql & " and (scbal + scsuma) < 0 " & " GROUP by scccy "
                           strSql = CDbl(GetDOMValue(selectionStr, glib)).ToString()
                        End If
                     End If

                     I = 8
                     For J = 0 To I - 1
                        fldName = "FLD" & CStr(J)
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = "0"
                        Else
                           selectionStr = GetSelectionCritDOM(drv.Item(fldName), drv.Item("RPTTYPE"), glib)
                           If selectionStr = "" Then
                              fld(J) = "0"
                           Else
                              selectionStr = selectionStr & " and (scbal + scsuma) < 0 " & " GROUP by scccy "
                              fld(J) = CDbl( _
                                          GetDOMValue(selectionStr, glib)).ToString()
                           End If
                        End If
                     Next
                     useODBC = False
                  Case "D"
                     ' rptcode is appended right after "scact ", so it must carry the rest of that
                     ' condition. The null check comes after the text is already built.
                     selectionStr = "select scccy, sum((scbal + scsuma)/100)" & _
                        " from  %db%.scpf where (scbal + scsuma) <> 0 and scact " & _
                        drv.Item("rptcode") & " GROUP BY scccy"
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        strSql = "0"
                     Else
                        strSql = CDbl(GetDOMValue(selectionStr, glib)).ToString()
                     End If

                     I = 8
                     For J = 0 To I - 1
                        fldName = "FLD" & CStr(J)
                        ' Each fld column builds its own query the same way, and a null column
                        ' stores 0 without calling GetDOMValue.
                        selectionStr = "select scccy, sum((scbal + scsuma)/100)" & _
                        " from  %db%.scpf where (scbal + scsuma) <> 0 and scact " & _
                        drv.Item(fldName) & " GROUP BY scccy"
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = "0"
                        Else
                           fld(J) = CDbl( _
                                       GetDOMValue(selectionStr, glib)).ToString()
                        End If
                     Next
                     useODBC = False
                  Case "M"
                     ' M rows read the column named in fld1 from the table named by rptcode, where
                     ' the GetRptCodeField key equals fld0. Every table except MBR330 scales the
                     ' value by 1000. These rows run through SQLCmdEx, because useODBC is False
                     ' and M is not in the ready-number list below.
                     If drv.Item("rptcode") = "MBR330" Then
                        strSql = "Select " & drv.Item("fld1") & " from " & drv.Item("rptcode") & " where " & _
                            GetRptCodeField(drv.Item("rptcode")) & " = '" & drv.Item("fld0") & "'"
                     Else
                        strSql = "Select " & drv.Item("fld1") & " * 1000 from " & drv.Item("rptcode") & " where " & _
                            GetRptCodeField(drv.Item("rptcode")) & " = '" & drv.Item("fld0") & "'"
                     End If
                     I = 0
                     useODBC = False
                  Case "S"
                     ' S rows hold a complete query in rptcode and produce only rptAmt.
                     strSql = drv.Item("rptcode")
                     strSql = processSQLString(strSql, glib)
                     I = 0
                     useODBC = True
                  Case "S2", "S9"
                     ' S2 and S9 rows hold a query in rptcode and in each of fld0 to fld7. A null
                     ' column becomes "", which stores 0.
                     If Convert.IsDBNull(drv.Item("rptcode")) Then
                        strSql = ""
                     Else
                        strSql = drv.Item("rptcode")
                        strSql = processSQLString(strSql, glib)
                     End If
                     I = 8
                     For J = 0 To I - 1
                        If Convert.IsDBNull(drv.Item("fld" & CStr(J).Trim)) Then
                           fld(J) = ""
                        Else
                           fld(J) = drv.Item("fld" & CStr(J).Trim)
                           fld(J) = processSQLString(fld(J), glib)
                        End If
                     Next
                     useODBC = True
               End Select

               DomValue = 0
               For J = 0 To I
                  Select Case J
                     Case 1 To 9
                        ' From J = 1 the column text replaces strSql, so strSql holds the rptcode
                        ' result only while J = 0.
                        strSql = fld(J - 1)
                        fldName = "Amt" & (J - 1).ToString.Trim
                     Case Else
                        fldName = "rptAmt"
                  End Select

                  ' For these types strSql is already a number in text form, so no query is run.
                  ' "%total%" stores the sum of the columns before it. For example, rptAmt "10",
                  ' Amt0 "5" and Amt1 "%total%" give 10, 5 and 15. A "%total%" value is not added
                  ' to the running sum.
                  If drv.Item("rpttype") = "V" Or drv.Item("rpttype") = "D" Or drv.Item("rpttype") = "F" Or _
                          drv.Item("rpttype") = "FP" Or drv.Item("rpttype") = "FN" Or drv.Item("rpttype") = "F-" Or _
                          drv.Item("rpttype") = "F+" Or drv.Item("rpttype") = "FT" Or _
                          drv.Item("rpttype") = "FA" Then
                     Select Case strSql
                        Case ""
                           ObjAmt = 0
                        Case "%total%"
                           ObjAmt = DomValue
                        Case Else
                           ObjAmt = strSql
                           DomValue = DomValue + ObjAmt
                     End Select
                  Else
                     If useODBC Then
                        With ODBCCmd
                           .CommandText = strSql
                           Select Case strSql
                              Case ""
                                 ObjAmt = 0
                              Case "%total%"
                                 ObjAmt = DomValue
                              Case Else
                                 ' The ODBC branch gets its value from getAmount(strSql). A DBNull
                                 ' becomes 0, and Val keeps only the leading numeric part of the
                                 ' text, so unparseable text also stores 0.
                                 ObjAmt = getAmount(strSql)
                                 If Convert.IsDBNull(ObjAmt) Then ObjAmt = 0
                                 ObjAmt = Val(ObjAmt.ToString)
                                 DomValue = DomValue + ObjAmt
                           End Select
                        End With
                     Else
                        With SQLCmdEx
                           .CommandText = strSql
                           ' In the cases listed above, only M rows, and unlisted types inheriting
                           ' a False useODBC, reach this branch. The query runs as is, with no
                           ' "%total%" handling, and its value is not added to DomValue.
                           ObjAmt = .ExecuteScalar()
                           If Convert.IsDBNull(ObjAmt) Then ObjAmt = 0
                        End With
                     End If

                  End If

                  ' Clamping happens after any "%total%" substitution. For example, -25 on an F+
                  ' or L+ row becomes 0, and 40 on an F- or L- row becomes 0.
                  Select Case signX
                     Case "+"
                        If ObjAmt < 0 Then
                           ObjAmt = 0
                        End If
                     Case "-"
                        If ObjAmt > 0 Then
                           ObjAmt = 0
                        End If
                     Case Else
                        'do nothing
                  End Select
                  With SQLCmdEx
                     ' cnb is the value written to the amount column. signcomp "-" negates it,
                     ' while CBNAMT receives ObjAmt unsigned and unconverted.
                     cnb = ObjAmt
                     If drv.Item("signcomp") = "-" Then cnb = Convert.ToDouble(ObjAmt) * -1

                     If Val(drv.Item("CBNCODE")) <> 0 Then
                        cbn = Convert.ToInt64(drv.Item("CBNCODE"))
                        ' Codes 96710 to 96750 are divided by getFX("USD") and rounded to 2
                        ' places. For example, 3000 with a rate of 1500 stores 2.
                        If cbn >= 96710 And cbn <= 96750 Then
                           cnb = cnb / getFX("USD")
                           cnb = Math.Round(cnb, 2)
                        End If
                     End If

                     ' Each pass updates one amount column and overwrites CBNAMT. CBNAMT therefore
                     ' ends with the ObjAmt of the row's last column.
                     strSql = "update efass_config SET " & fldName & " = " & CStr(cnb) & _
                         ", CBNAMT = " & ObjAmt & " where S_N = " & drv.Item("S_N")
                     .CommandText = strSql
                     .ExecuteNonQuery()
                  End With
               Next

            End While
         End If
         ' The reader is closed before its connection, and the other two connections are closed
         ' after it.
         drv.Close()

         SQLCmd.Connection.Close()
         SQLCmdEx.Connection.Close()
         ODBCCmd.Connection.Close()

      Catch ex
         ' Any error shows its message and skips all remaining rows and columns. Updates already
         ' executed keep their values.
         MsgBox(ex.Message)
      End Try

      ' GetTotals runs after the Try block, so it runs both after success and after an error is
      ' shown.
      GetTotals(rpt)
   End Function


End Module
