''' <summary>
''' Turns a device id string into a five-digit numeric code by evaluating a small postfix (RPN)
''' expression once per character. processDeviceid resets the fields key, i and c and creates a
''' fresh stack, then for each character sets c to its character code and i to its zero-based
''' position. ApplyRPNtoChar tokenizes RPNString with GetNextOperand and GetNextoperator and pushes
''' operands, while PerformOp pops two values, resolves the names c, i and key from the fields and
''' pushes the result. The single value left on the stack becomes key for the next character, and
''' the final key is range-adjusted by Over_UnderFlow and zero-padded.
''' </summary>
Public Class clsDynamicReg


    ''' <summary>
    ''' Evaluation stack: operands go on as strings and PerformOp results as Integers. It is
    ''' recreated on every processDeviceid call, so nothing carries over between ids.
    ''' </summary>
    Private Mystack As Stack

    ''' <summary>
    ''' Running accumulator read by the token key, so each character's result builds on all earlier
    ''' characters.
    ''' </summary>
    Private key As Integer = 0
    Private i As Integer
    Private c As Integer
    'Change RPN String To Directly translate to Dys Language or memory values once
    'Development Complete.
    Private Const RPNString As String = "i 0 * 565 * key + c 2 * +"

    '****************************************************
    'Perform An action on the two values from the Stack
    '****************************************************
    Private Function PerformOp(ByVal [operator] As String) As Boolean
        ' OP1 is the top of the stack (the right-hand operand) and OP2 the value below it; each
        ' case pops two values, so the stack must hold at least two when an operator is reached.
        Dim success As Boolean = True, OP1 As Object, OP2 As Object, result As Integer

        Select Case [operator]
            Case "+"
                OP1 = Mystack.Pop()
                OP2 = Mystack.Pop()
                ' Variable names are swapped for the current field values; anything else, such as
                ' "565" or an Integer pushed by an earlier operation, goes straight to
                ' Convert.ToInt32.
                If Convert.ToString(OP1) = "c" Then
                    OP1 = c
                End If
                If Convert.ToString(OP2) = "c" Then
                    OP2 = c
                End If

                If Convert.ToString(OP1) = "i" Then
                    OP1 = i
                End If
                If Convert.ToString(OP2) = "i" Then
                    OP2 = i
                End If

                If Convert.ToString(OP1) = "key" Then
                    OP1 = key
                End If
                If Convert.ToString(OP2) = "key" Then
                    OP2 = key
                End If

                result = Convert.ToInt32(OP1) + Convert.ToInt32(OP2)
            Case "-"
                OP1 = Mystack.Pop()
                OP2 = Mystack.Pop()
                If Convert.ToString(OP1) = "c" Then
                    OP1 = c
                End If
                If Convert.ToString(OP2) = "c" Then
                    OP2 = c
                End If

                If Convert.ToString(OP1) = "i" Then
                    OP1 = i
                End If
                If Convert.ToString(OP2) = "i" Then
                    OP2 = i
                End If

                If Convert.ToString(OP1) = "key" Then
                    OP1 = key
                End If
                If Convert.ToString(OP2) = "key" Then
                    OP2 = key
                End If

                result = Convert.ToInt32(OP1) + Convert.ToInt32(OP2)
            Case "*"

                OP1 = Mystack.Pop()
                OP2 = Mystack.Pop()

                If Convert.ToString(OP1) = "c" Then
                    OP1 = c
                End If
                If Convert.ToString(OP2) = "c" Then
                    OP2 = c
                End If

                If Convert.ToString(OP1) = "i" Then
                    OP1 = i
                End If
                If Convert.ToString(OP2) = "i" Then
                    OP2 = i
                End If

                If Convert.ToString(OP1) = "key" Then
                    OP1 = key
                End If
                If Convert.ToString(OP2) = "key" Then
                    OP2 = key
                End If

                result = Convert.ToInt32(OP1) * Convert.ToInt32(OP2)
            Case "=="
                OP1 = Mystack.Pop()
                OP2 = Mystack.Pop()

                If Convert.ToString(OP1) = "c" Then
                    OP1 = c
                End If
                If Convert.ToString(OP2) = "c" Then
                    OP2 = c
                End If

                If Convert.ToString(OP1) = "i" Then
                    OP1 = i
                End If
                If Convert.ToString(OP2) = "i" Then
                    OP2 = i
                End If

                If Convert.ToString(OP1) = "key" Then
                    OP1 = key
                End If
                If Convert.ToString(OP2) = "key" Then
                    OP2 = key
                End If

                ' Comparison yields 1 or 0 so its result can feed further arithmetic on the stack.
                If Convert.ToInt32(OP1) = Convert.ToInt32(OP2) Then
                    result = 1
                Else
                    result = 0
                End If
            Case "/"
                OP1 = Mystack.Pop()
                OP2 = Mystack.Pop()

                If Convert.ToString(OP1) = "c" Then
                    OP1 = c
                End If
                If Convert.ToString(OP2) = "c" Then
                    OP2 = c
                End If

                If Convert.ToString(OP1) = "i" Then
                    OP1 = i
                End If
                If Convert.ToString(OP2) = "i" Then
                    OP2 = i
                End If

                If Convert.ToString(OP1) = "key" Then
                    OP1 = key
                End If
                If Convert.ToString(OP2) = "key" Then
                    OP2 = key
                End If

                ' Integer / Integer gives a Double here, and Convert.ToInt32 rounds it to the
                ' nearest integer, with halves going to the even neighbour, rather than
                ' truncating.
                result = Convert.ToInt32(Convert.ToInt32(OP1) / Convert.ToInt32(OP2))
            Case Else
                ' An unknown operator pops and pushes nothing, and ApplyRPNtoChar ignores the
                ' False return.
                success = False
        End Select

        ' If the operator worked, PUSH the results
        If success Then
            Mystack.Push(result)
        End If

        Return success
    End Function 'PerformOp

    ''' <summary>
    ''' Looks only at the front of the already trimmed string: first a single-character arithmetic
    ''' operator, then the two-character ==. OP is left untouched when nothing matches.
    ''' </summary>
    Private Function GetNextoperator(ByVal RPNString As String, ByRef OP As String) As Boolean
        Dim found As Boolean = False
        Dim ch As String = Strings.Mid(RPNString, 1, 1)

        If Strings.InStr("+-*/", ch) > 0 Then
            found = True
            OP = ch
        Else
            ch = Strings.Mid(RPNString, 1, 2)

            If ch = "==" Then
                found = True
                OP = ch
            End If
        End If

        Return found
    End Function

    ''' <summary>
    ''' Reads one operand from the front of the string: one of the names i, c or key, or a run of
    ''' digits ended by a space. When the first character is not an operand, OP becomes Nothing and
    ''' ApplyRPNtoChar tries GetNextoperator instead.
    ''' </summary>
    Private Function GetNextOperand(ByVal RPNString As String, ByRef OP As String) As Boolean

        Dim idx As Integer = 1
        GetNextOperand = False
        Dim opstring As String

        Dim ch As String
        While idx <> Len(RPNString)

            ch = LCase(Mid(RPNString, idx, 1))
            If ch = "i" Or ch = "c" Then
                opstring = ch
                GetNextOperand = True
                Exit While
            ElseIf LCase(Mid(RPNString, idx, 3)) = "key" Then
                opstring = LCase(Mid(RPNString, idx, 3))
                GetNextOperand = True
                Exit While
            ElseIf isoperand(ch) Then
                opstring += ch
                GetNextOperand = True
            Else
                Exit While
            End If
            idx += 1
        End While

        OP = opstring

        Return GetNextOperand
    End Function

    ''' <summary>
    ''' PerformOp reads c, i and key from the class fields, not from these parameters, so the caller
    ''' must set the fields first. Each pass trims, then consumes one token by cutting its length
    ''' off the front. Every token must be one the two scanners recognize, or RPNStr never shrinks.
    ''' </summary>
    Private Sub ApplyRPNtoChar(ByVal pchar As String, ByVal c As Integer, ByVal i As Integer, ByVal RPNStr As String)
        Dim OP As String
        While RPNStr <> ""
            RPNStr = Strings.Trim(RPNStr)

            If GetNextOperand(RPNStr, OP) Then
                Mystack.Push(OP)
                RPNStr = Strings.Mid(RPNStr, Strings.Len(OP) + 1)
            Else
                If GetNextoperator(RPNStr, OP) Then
                    PerformOp(OP)

                    RPNStr = Strings.Mid(RPNStr, Strings.Len(OP) + 1)
                End If
            End If
        End While
    End Sub

    Public Function processDeviceid(ByVal SrcString As String) As String

        Dim junk As Integer
        Dim idx As Integer = 1, outstring As String
        Dim ch As String
        ' Keeps as many leading characters as the trimmed length, so the count of spaces Trim
        ' would remove is dropped from the end.
        Dim TempStr As String = Strings.Mid(SrcString, 1, Strings.Len(Trim(SrcString)))
        key = 0
        i = 0
        c = 0

        'Stack type to use

        Mystack = New Stack

        ' Ids longer than ten characters shrink to their first five and last five characters.
        ' Shorter ids are used untouched, spaces included.
        If Strings.Len(SrcString) > 10 Then
            SrcString = Strings.Mid(TempStr, 1, 5) + Strings.Mid(TempStr, (Strings.Len(TempStr) - 4))
        End If

        ' Empty input skips the loop and produces 00000.
        While idx <> Strings.Len(SrcString) + 1

            ch = Strings.Mid(SrcString, idx, 1)
            c = Strings.Asc(ch)
            i = idx - 1

            '*******************
            ApplyRPNtoChar(ch, c, i, RPNString)
            ' Because i is multiplied by 0, the expression reduces to key + c*2. For "AB": A (65)
            ' gives 0+130=130, then B (66) gives 130+132=262, so the output is 00262.
            key = Convert.ToInt32(Mystack.Pop())
            idx += 1
        End While

        junk = key
        junk = Over_UnderFlow(junk)
        outstring = Convert.ToString(junk)
        ' Leading zeros pad the code to five digits, for example 262 becomes 00262; this loop only
        ' ever adds characters.
        While Strings.Len(outstring) <> 5
            outstring = "0" + outstring
        End While
        processDeviceid = outstring
    End Function
    ''' <summary>
    ''' Returns True for a single digit, c or i, and the default False for anything else. Empty and
    ''' space inputs are forced to False, since InStr reports a match for an empty search string.
    ''' </summary>
    Private Function isoperand(ByVal op As String) As Boolean
        Dim strops As String = "0123456789ci"
        If Strings.InStr(strops, op) > 0 Then
            isoperand = True
        End If

        If op = "" Or op = " " Then
            isoperand = False
        End If

    End Function
    ''' <summary>
    ''' Values above 65535 are reduced by 65535 once, so 70000 becomes 4465. Negative values become
    ''' 65535 minus the value, so -10 becomes 65545.
    ''' </summary>
    Private Function Over_UnderFlow(ByVal pvalue As Integer) As Integer
        If pvalue > 65535 Then
            pvalue -= 65535
        End If
        If pvalue < 0 Then
            pvalue = 65535 - pvalue
        End If
        Over_UnderFlow = pvalue
    End Function

End Class
