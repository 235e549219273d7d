''' <summary>
''' Fills in and checks one DataRow against field descriptions passed as parallel pipe-delimited
''' strings, where position x in each string describes the same column. Key, active and edit-date
''' columns get default or current values and skip all checks. Every other column may first be
''' recomputed from a formula and coerced to its type, then tested for a required value and a
''' matching type. The first failure is logged and stops the check, so the Boolean result only tells
''' whether every field passed.
''' </summary>
Friend NotInheritable Class gForms

    Friend Shared Function ValidateRow(ByRef dRow As DataRow, fldNames As String, fldLabels As String, fldTypes As String, fldFormats As String, fldCalcs As String, fldReqs As String, Optional showMessages As Boolean = True) As Boolean
        ' The result stays False on every early exit through Get_Out, and only becomes True after
        ' the loop finishes.
        Validaterow = False
        ' All six lists are indexed by the same x, so a list shorter than the names list raises an
        ' index error, which the Catch turns into a False result.
        Dim FldName() As String = fldNames.Split("|"c)
        Dim FldLabel() As String = fldLabels.Split("|"c)
        Dim FldType() As String = fldTypes.Split("|"c)
        Dim FldFormat() As String = fldFormats.Split("|"c)
        Dim FldCalc() As String = fldCalcs.Split("|"c)
        Dim FldReq() As String = fldReqs.Split("|"c)

        Dim ErrText As String

        Dim x As Integer = 0

        Try
            ' A missing row returns False without logging anything.
            If dRow Is Nothing Then GoTo Get_Out

            For x = 0 To FldName.GetUpperBound(0)
                Select Case FldName(x)
                    ' A new row gets its unique ID here, but an existing ID is never replaced.
                    Case mData.FLD_KEYID
                        If dRow.Item(FldName(x)).ToString.Length = 0 Then
                            dRow.Item(FldName(x)) = mData.CreateUniqueID
                        End If

                    Case mData.FLD_ACTIVE
                        If dRow.Item(FldName(x)).ToString.Length = 0 Then
                            dRow.Item(FldName(x)) = "Yes"
                        End If

                    ' The edit date is overwritten on each validation, not only when it is empty.
                    Case mData.FLD_EDITDATE
                        dRow.Item(FldName(x)) = Now


                    Case Else

                        ' The row is passed as it stands, so a formula sees values already written
                        ' for earlier columns in this loop.
                        If FldCalc(x).Length > 0 Then
                            Dim TestResult As String = gUtils.CalculateFormula(dRow, FldName, FldFormat, FldCalc(x))

                            Dim fType As String = FldType(x)

                            Select Case fType
                                Case mData.FLDTYPE_INT
                                    ' A result that is not numeric is stored as 0, and CInt
                                    ' rounds, so "2.5" becomes 2.
                                    If Not IsNumeric(TestResult) Then TestResult = "0"
                                    dRow.Item(FldName(x)) = CInt(TestResult)
                                Case mData.FLDTYPE_BIGINT
                                    If Not IsNumeric(TestResult) Then TestResult = "0"
                                    dRow.Item(FldName(x)) = CLng(TestResult)
                                Case mData.FLDTYPE_NUMERIC
                                    If Not IsNumeric(TestResult) Then TestResult = "0"
                                    dRow.Item(FldName(x)) = CDbl(TestResult)
                                Case mData.FLDTYPE_DATE
                                    ' A result that is not a date clears the column to DBNull
                                    ' instead of failing.
                                    If Not IsDate(TestResult) Then
                                        dRow.Item(FldName(x)) = DBNull.Value
                                    Else
                                        dRow.Item(FldName(x)) = CDate(TestResult)
                                    End If
                                Case Else
                                    dRow.Item(FldName(x)) = TestResult
                            End Select
                        End If

                        ' **********************************************
                        ' Test for a validation error.
                        ' **********************************************
                        ErrText = FldLabel(x)
                        ' Without a label, the column name stands in with underscores as spaces,
                        ' so "due_date" reads "due date".
                        If ErrText.Length = 0 Then ErrText = FldName(x).Replace("_", " ")
                        ' Only a lowercase "x" marks a required field.
                        If FldReq(x) = "x" Then
                            ' Nothing, DBNull and an empty string all count as missing.
                            If dRow.Item(FldName(x)) Is Nothing OrElse dRow.Item(FldName(x)) Is DBNull.Value OrElse dRow.Item(FldName(x)).ToString.Length = 0 Then
                                ErrText = "'" & ErrText & "' is a required field."
                                gUtils.WriteErrorLog(ErrText, "No Value", showMessages)
                                GoTo Get_Out
                            End If
                        End If


                        ' Empty values pass the type check, so an optional field can stay blank.
                        Select Case FldType(x)
                            Case mData.FLDTYPE_INT, mData.FLDTYPE_BIGINT, mData.FLDTYPE_NUMERIC
                                If Not dRow.Item(FldName(x)) Is Nothing Then
                                    If Not dRow.Item(FldName(x)) Is DBNull.Value Then
                                        If dRow.Item(FldName(x)).ToString.Length > 0 Then
                                            ' IsNumeric tests the stored value, so numbers already
                                            ' coerced above always pass and only typed-in text can
                                            ' fail.
                                            If Not IsNumeric(dRow.Item(FldName(x))) Then
                                                ErrText &= " is not a number."
                                                gUtils.WriteErrorLog(ErrText, "Incorrect Type", showMessages)
                                                GoTo Get_Out
                                            End If
                                        End If
                                    End If
                                End If


                            Case mData.FLDTYPE_DATE
                                If Not dRow.Item(FldName(x)) Is Nothing Then
                                    If Not dRow.Item(FldName(x)) Is DBNull.Value Then
                                        If dRow.Item(FldName(x)).ToString.Length > 0 Then
                                            If Not IsDate(dRow.Item(FldName(x))) Then
                                                ErrText &= " is not a date."
                                                gUtils.WriteErrorLog(ErrText, "Incorrect Type", showMessages)
                                                GoTo Get_Out
                                            End If
                                        End If
                                    End If
                                End If

                            Case Else


                        End Select


                End Select
            Next

            Validaterow = True
Get_Out:

        Catch ex As Exception
            ' Any exception, such as a missing column or a failed conversion, is logged and
            ' reported as a failed validation.
            gUtils.WriteToLog(ex, showMessages, "")
            Validaterow = False
        Finally
            ' These Finally steps run on every exit, including the GoTo and the Catch.
            FldName = Nothing
            FldLabel = Nothing
            FldType = Nothing
            FldFormat = Nothing
            FldReq = Nothing
            FldCalc = Nothing
        End Try

    End Function

End Class
