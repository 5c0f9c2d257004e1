''' <summary>
''' Checks program serial numbers and derives a security key from a serial, a trade name and a
''' machine ID. A serial holds two 8-character blocks, each ending in a check digit that Serie_CRC
''' computes from the block's first seven characters. obtenerClaveSeguridad_V8 reads the numeric
''' parts of the serial and of the machine ID, passes 30 character codes through a lookup table and
''' stretches the sum into a 15-digit string.
''' </summary>
Module mSerieClaves

    Public Function Comprobar_Serie_Programa(ByVal nSerie As String) As Boolean

        On Error Resume Next

        Dim variable_1 As String
        Dim variable_2 As String
        Dim crc_1 As String
        Dim crc_2 As String

        Dim xCrc_1 As String
        Dim xCrc_2 As String

        Comprobar_Serie_Programa = False

        ' Blocks are positions 1–8 and 10–17; position 9 is never examined.
        If Len(nSerie) <> 17 Then
            Exit Function
        End If

        variable_1 = Mid$(nSerie, 1, 8)
        variable_2 = Mid$(nSerie, 10, 8)

        xCrc_1 = Left$(variable_1, 7)
        xCrc_2 = Left$(variable_2, 7)

        crc_1 = Right$(variable_1, 1)
        crc_2 = Right$(variable_2, 1)

        If crc_1 <> Serie_CRC(xCrc_1) Then
            Exit Function
        End If

        If crc_2 <> Serie_CRC(xCrc_2) Then
            Exit Function
        End If

        Return True

    End Function

    ''' <summary>
    ''' Adds each character code to its 1-based position, then sums decimal digits until one digit
    ''' remains: "AB" gives (65+1)+(66+2)=134, then 1+3+4=8. The Long is returned as text, so the
    ''' check digit is compared as a string.
    ''' </summary>
    Private Function Serie_CRC(ByVal Valor As String) As String
        On Error Resume Next

        Dim longitud As Integer
        Dim Contador As Integer
        Dim xVariable As Long
        Dim Position As Long
        Dim varCadena As String

        longitud = Len(Valor)

        For Contador = 1 To longitud
            Position = Position + (Asc(Mid$(Valor, Contador, 1)) + Contador)
        Next

        While Position > 9
            varCadena = Position
            xVariable = 0

            For Contador = 1 To Len(varCadena)
                ' Each digit character is implicitly converted to a number when added.
                xVariable = xVariable + Mid$(varCadena, Contador, 1)
            Next
            Position = xVariable
        End While

        Return Position

    End Function

    Public Function obtenerClaveSeguridad_V8(ByVal Numero_Serie_Programa As String, ByVal Nombre_Comercial As String, ByVal ID_maquina As String) As String
        Dim nombre As String = ""
        Try
            Dim v1 As Long = Nothing
            Dim v2 As Long
            Dim ResultadoDivision As Long
            Dim ResultadoAEnviar As String
            Dim variable_1 As Long = Nothing
            Dim variable_2 As Long = Nothing
            Dim EstablecerModulo As Long
            Dim CadenaATrabajar As String
            Dim varVersion As Long = Nothing
            Dim VariableModulo As Short
            Dim iVueltas As Integer

            If Numero_Serie_Programa = "" Then Return ""
            If Nombre_Comercial = "" Then Return ""
            If ID_maquina = "" Then Return ""

            ResultadoAEnviar = ""

            ' Takes the seven digits before each check digit; text that does not parse as Long
            ' sends control to the catch, which returns "".
            variable_1 = CType(Numero_Serie_Programa.Substring(0, 7).ToString, Long)
            variable_2 = CType(Numero_Serie_Programa.Substring(9, 7).ToString, Long)
            ' The serial's second character is an offset added to every code; only 2 to 9 are
            ' kept, any other digit becomes 0.
            VariableModulo = CType(Numero_Serie_Programa.Substring(1, 1).ToString, Short)

            Select Case VariableModulo
                Case 2, 3, 4, 5, 6, 7, 8, 9
                Case Else : VariableModulo = Nothing
            End Select

            ' ID_maquina is read as "number-number", split at the first hyphen into v1 and v2;
            ' without a hyphen Substring(0, -1) throws and the catch returns "".
            v1 = CType(ID_maquina.Substring(0, InStr(1, ID_maquina, "-") - 1).ToString, Long)
            v2 = CType(ID_maquina.Substring(InStr(1, ID_maquina, "-")).ToString, Long)

            CadenaATrabajar = Nombre_Comercial.Normalize()

            Dim NumerosClave(170) As Integer
            ' <NumerosClave(32) a NumerosClave(170): valores de la tabla de claves>

            'variables a usar
            varVersion = 65
            ResultadoAEnviar = ""
            ResultadoDivision = 0
            ' Always 30 rounds: the name's characters come first, and once it runs out the codes
            ' 65, 66 and onward take their place.
            For iVueltas = 0 To 29
                If iVueltas <= CadenaATrabajar.Length - 1 Then
                    EstablecerModulo = Asc(CadenaATrabajar.Chars(iVueltas))
                    nombre = nombre & CadenaATrabajar.Chars(iVueltas) & ": " & EstablecerModulo & vbCrLf
                Else
                    EstablecerModulo = varVersion
                    varVersion = varVersion + 1
                End If
                EstablecerModulo = EstablecerModulo + VariableModulo
                ' Indices outside 32–170 fall back to entry 55, keeping lookups in the array.
                If EstablecerModulo < 32 Or EstablecerModulo > 170 Then EstablecerModulo = 55
                ResultadoDivision = ResultadoDivision + NumerosClave(EstablecerModulo) * 100 + variable_1 + variable_2 + v1 + v2
            Next

            ' Multiplies by 12 until the sum has at least 14 digits.
            While ResultadoDivision.ToString.Length < 14
                ResultadoDivision = ResultadoDivision * 12
            End While

            ResultadoAEnviar = "0"
            While ResultadoAEnviar.Length() < 15
                ' Adds the same total onto the running value until its text reaches 15 characters;
                ' only the first 15 are kept.
                ResultadoAEnviar = Val(ResultadoAEnviar) + (ResultadoDivision) + CType((variable_1 + variable_2), Long) + (v1 + v2)
            End While
            ResultadoAEnviar = ResultadoAEnviar.Substring(0, 15)
            Return ResultadoAEnviar
        Catch ex As Exception
            ' On failure the collected trace of character codes is shown before an empty key is
            ' returned.
            MsgBox(nombre.ToString)
            Return ""
        End Try
    End Function

End Module
