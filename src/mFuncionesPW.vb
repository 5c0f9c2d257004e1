''' <summary>
''' Numeric and conversion helpers: percentage arithmetic rounded half-up, lenient conversion of
''' stored values to Boolean, and splitting a packed colour integer into red, green and blue. Errors
''' are swallowed and turned into a neutral 0 or False.
''' </summary>
Module mFuncionesPW

    Public Function PORCIENTO(ByVal varNUMERO As Decimal, ByVal PORCENTAJE As Single, ByVal Signo As String, ByVal Decimales As Byte) As Decimal
        Try
            Dim Total As Decimal

            ' "+" adds the percentage, "-" subtracts it, "=" returns only the percentage part, "<"
            ' removes a percentage already included (121 with 21 gives 100); any other sign leaves
            ' Total at 0.
            Select Case Signo
                Case "+"
                    Total = Val(varNUMERO) + (Val(varNUMERO) * PORCENTAJE / 100)
                Case "-"
                    Total = Val(varNUMERO) - (Val(varNUMERO) * PORCENTAJE / 100)
                Case "="
                    Total = Val(varNUMERO) * (PORCENTAJE / 100)
                Case "<"
                    Total = Val(varNUMERO) / (1 + (PORCENTAJE / 100))
            End Select

            Return Redondeo(Total, Decimales)

        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Function Redondeo(ByVal Numero As Decimal, ByVal Decimales As Byte)
        Try
            ' Scales by 10^Decimales, adds 0.5 and floors with Int before scaling back: 2.345 with
            ' 2 decimals gives 234.5+0.5=235, so 2.35; -2.345 gives -234, so -2.34.
            Return Int((Numero * (10 ^ Decimales)) + 0.5) / (10 ^ Decimales)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function mi_Bool(ByVal Dato As Object) As Boolean
        Try

            ' Compared as text: a number compared with "True" or "Falso" would throw.
            Select Case CStr(Dato)
                Case "0", "False", "Falso", ""
                    Return False

                Case "1", "-1", "True", "Verdadero"
                    Return True

                ' Unlisted text such as "yes" or "2" also counts as False.
                Case Else
                    Return False

            End Select

        Catch ex As Exception
            Return False

        End Try
    End Function

    Public Function GetRGB(ByVal nColor As Long, ByRef r As Long, ByRef g As Long, ByRef b As Long)

        ' Low byte is red, next green, third blue: &HFF8040 gives r=64, g=128, b=255.
        r = nColor And &HFF
        g = (nColor And &HFF00) \ 256
        b = (nColor And &HFF0000) \ 65536

    End Function

End Module
