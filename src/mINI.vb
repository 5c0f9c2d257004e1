''' <summary>
''' Reads and writes INI values through mMain.mConfig for two files. One is the PosWin file
''' pwFICHEROINI under pwPROGRAMA_PATH, and the other is this program's lkNombreFicheroINI under
''' lkPathPrograma. Reads pass "" as the default for a missing key. Bool_01 and miBool convert
''' booleans to and from the text stored in these files.
''' </summary>
Module mINI
    Public Function PosWin_INI_Lee(ByVal sSeccion As String, ByVal sKey As String) As String
        Dim sFichero As String
        ' Adds a backslash only when the path lacks one, so "C:\PosWin" and "C:\PosWin\" both give
        ' "C:\PosWin\POSWIN.INI".
        If Right(nVariables.pwPROGRAMA_PATH, 1) = "\" Then
            sFichero = nVariables.pwPROGRAMA_PATH & nVariables.pwFICHEROINI
        Else
            sFichero = nVariables.pwPROGRAMA_PATH & "\" & nVariables.pwFICHEROINI
        End If
        Return mMain.mConfig.IniGet(sFichero, sSeccion, sKey, "")
    End Function

    Public Sub PosWin_INI_Graba(ByVal sSeccion As String, ByVal sKey As String, ByVal sValor As String)
        Dim sFichero As String
        If Right(nVariables.pwPROGRAMA_PATH, 1) = "\" Then
            sFichero = nVariables.pwPROGRAMA_PATH & nVariables.pwFICHEROINI
        Else
            sFichero = nVariables.pwPROGRAMA_PATH & "\" & nVariables.pwFICHEROINI
        End If
        Call mMain.mConfig.IniWrite(sFichero, sSeccion, sKey, sValor)
    End Sub


    Public Function Raldavo_INI_Lee(ByVal sSeccion As String, ByVal sKey As String) As String
        Dim sFichero As String
        sFichero = nVariables.lkPathPrograma & "\" & nVariables.lkNombreFicheroINI
        Return mMain.mConfig.IniGet(sFichero, sSeccion, sKey, "")
    End Function

    Public Sub Raldavo_INI_Graba(ByVal sSeccion As String, ByVal sKey As String, ByVal sValor As String)
        Dim sFichero As String
        sFichero = nVariables.lkPathPrograma & "\" & nVariables.lkNombreFicheroINI
        Call mMain.mConfig.IniWrite(sFichero, sSeccion, sKey, sValor)
    End Sub

    Function Bool_01(ByVal valBool) As String
        If valBool Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

    Function miBool(ByVal valor) As Boolean
        Select Case valor
            ' Accepts "1", as written by Bool_01, as well as "True" and "-1". Every other value,
            ' including an empty one, gives False.
            Case "1", "True", "-1"
                Return True
            Case Else
                Return False
        End Select
    End Function
End Module
