Partial Module utility

    Public Function parseUSParam(ByVal param As String) As String

        Dim retVar As String ' final version of us Param
        Dim currentChar As String
        ' Only indices 1 to 100 are filled, and index 0 is never used, so more than 100 values
        ' would run past the array bounds.
        Dim inputParams(100) As String 'array to keep all the range params

        ' Initialize 
        For j = 1 To 100
            inputParams(j) = ""
        Next j
        Dim commaFlag As Boolean
        Dim mnemWithoutComma As Boolean = False
        Dim msgString, acct1, acct2, mnem As String
        Dim mnemMap As String
        'Assumes that mnem is found at first 3 bytes always
        Dim leftStartPos As Integer = 5
        ' The split loop stops only when rightEndPos reaches Len(param), so param needs at least
        ' five characters. A comma at that last position is a trailing comma.
        Dim rightEndPos As Integer = 5
        ' kk is the next free slot, and after the loop it is decremented to the number of stored
        ' values.
        Dim kk As Integer = 1
        'first break the params

        Do
            commaFlag = False
            ' Each pass examines one character, and leftStartPos marks where the current value
            ' began.
            currentChar = Mid(param, rightEndPos, 1)
            If currentChar = "," Then
                inputParams(kk) = Trim(Mid(param, leftStartPos, rightEndPos - leftStartPos))
                kk = kk + 1
                leftStartPos = rightEndPos + 1
                commaFlag = True
            End If
            ' At the end the remainder is always stored as the last value, so kk is at least 1
            ' after the loop; for example, "IBC 10, 20" stores "10" and "20" and kk ends at 2.
            If rightEndPos = Len(param) Then
                If commaFlag = True Then
                    ' End stops the program after the message, so bad input never yields a return
                    ' value.
                    MsgBox("comma error")
                    End
                End If
                inputParams(kk) = Trim(Mid(param, leftStartPos, rightEndPos - leftStartPos + 1))
                kk = kk + 1
                leftStartPos = rightEndPos + 1
                rightEndPos = leftStartPos
                ' Setting this flag is the only way the loop exits.
                mnemWithoutComma = True
            End If
            rightEndPos = rightEndPos + 1
        Loop Until mnemWithoutComma = True
        kk = kk - 1
        'Start forming the retVar string

        mnem = Left(param, 3)
        ' mapping is characters two and three, for example "BC" from "IBC".
        Dim mapping As String = Mid(param, 2, 2)
        retVar = ""

        If Left(mnem, 1) = "I" Or Left(mnem, 1) = "N" Then
            If Left(mnem, 1) = "I" Then
                msgString = " in "
            Else
                msgString = " not in "
            End If

            If mapping = "SX" Then
                mnemMap = "scas"
            End If
            If mapping = "VA" Then
                mnemMap = "left(scan,4)"
            End If
            If mapping = "05" Then
                mnemMap = "scact"
            End If
            If mapping = "04" Then
                mnemMap = "scctp"
            End If
            If mapping = "BC" Then
                mnemMap = "scan"
            End If
            If mapping = "03" Then
                mnemMap = "scsac"
            End If
            If mapping = "08" Then
                mnemMap = "scccy"
            End If
            If mapping = "P4" Then
                mnemMap = "scp4r"
            End If

            If mapping = "SC" Then
                mnemMap = "scai"
            End If
            If mapping = "06" Then
                mnemMap = "scacd"
            End If

            ' Code 49 passes this check without a column name, because its condition is built
            ' separately below.
            If mapping <> "SX" And mapping <> "VA" And mapping <> "05" And mapping <> "04" And mapping <> "BC" And _
                mapping <> "03" And mapping <> "08" And mapping <> "49" And mapping <> "P4" And _
                mapping <> "SC" And mapping <> "06" Then
                MsgBox("unrecognized mnemonic: " + mnem)
                End
            End If

            For jj = 1 To kk
                ' Doubling single quotes keeps each value inside its SQL string literal.
                retVar = retVar + ",'" + Replace(Trim(inputParams(jj)), "'", "''") + "'"
            Next jj

            ' Drops the leading comma, and retVar cannot be empty here since kk is at least 1.
            retVar = Right(retVar, Len(retVar) - 1)

            If mapping = "SC" Then

                retVar = " and " + mnemMap + retVar.Substring(2, 2) + msgString + "('Y')"
            Else
                ' For example, "IBC 10, 20" gives " and scan in ('10','20')".
                retVar = " and " + mnemMap + msgString + "(" + retVar + ")"
            End If

            'sc49 is special case
            If mapping = "49" Then
                ' For 49 the list built above is discarded and replaced by a sign test on scbal +
                ' scsuma, where the first value D means below zero and C means zero or more.
                If Left(mnem, 1) = "I" Then
                    msgString = " "
                Else
                    msgString = " not "
                End If

                If inputParams(1) = "D" Then

                    retVar = " and " + msgString + " (scbal + scsuma) < 0 "
                End If

                If inputParams(1) = "C" Then

                    retVar = " and " + msgString + " (scbal + scsuma) >= 0 "
                End If

                If inputParams(1) <> "D" And inputParams(1) <> "C" Then
                    MsgBox("Error Condition 49")
                    End
                End If

            End If
        Else

            If Left(mnem, 1) = "R" Or Left(mnem, 1) = "X" Then
                ' Values must come in low/high pairs; kk = 3 compares 1.5 with 1 and ends the
                ' program.
                If kk / 2 <> Int(kk / 2) Then
                    MsgBox("Range error")
                    End
                End If

                If Left(mnem, 1) = "R" Then
                    msgString = " "
                Else
                    msgString = " not "
                End If


                ' Here 08 and SX both map to scas, unlike the list form, where 08 maps to scccy.
                If mapping = "08" Or mapping = "SX" Then
                    mnemMap = "scas"
                End If
                If mapping = "VA" Then
                    mnemMap = "left(scan,4)"
                End If
                If mapping = "05" Then
                    mnemMap = "scact"
                End If
                If mapping = "BC" Then
                    mnemMap = "scan"
                End If

                If mapping <> "SX" And mapping <> "VA" And mapping <> "05" And mapping <> "BC" And mapping <> "08" Then
                    MsgBox("unrecognized mnemonic" + mnem)
                    End
                End If

                For jj = 1 To kk Step 2
                    acct1 = inputParams(jj)
                    acct2 = inputParams(jj + 1)
                    ' Example: "RBC 100,199" yields and ( ( scan >= '100' and scan <= '199' ) ),
                    ' apart from spacing; X puts not before the whole group of pairs.
                    retVar = retVar + " ( " + mnemMap + " >= '" + Replace(Trim(acct1), "'", "''") + "' and " + mnemMap + " <= '" + Replace(Trim(acct2), "'", "''") + "' ) or "
                Next jj
                ' Left(..., Len - 3) cuts the final "or " and wraps all pairs in one group; this
                ' form starts with "and" without the leading space the list form has.
                retVar = "and " + msgString + "( " + Left(retVar, Len(retVar) - 3) + " ) "
            Else
                MsgBox("Invalid Mnemonic : " + mnem)
                End
            End If

        End If

        Return retVar

    End Function

End Module
