Namespace CALNEVIO
''' <summary>
''' The routines of the old VB program that its forms call and that no C# class holds under these
''' names (MainModule, which declared or expected them, is replaced by the C# Globals and CALNEVIO_Main).
''' </summary>
Friend Module VBFormsRoutines
    ''' <summary>
    ''' SaTScan cluster detection is always on: the old start set this to True, and the C# program
    ''' offers it without a switch.
    ''' </summary>
    Friend g_SaTScan As Boolean = True

    ''' <summary>
    ''' Translates an English phrase of the screens: the program's resource of the same words
    ''' ("Resistance profile" -> ResistanceProfile) in the current language, else the phrase itself.
    ''' </summary>
    Friend Function ivDictTranslate(ByVal EnglishText As String) As String
        Dim key As String = String.Concat(EnglishText.Split(" "c).Select(Function(w) If(w.Length > 0, Char.ToUpperInvariant(w(0)) & w.Substring(1), w)))
        key = New String(key.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
        Dim translated As String = Nothing
        If key.Length > 0 Then translated = TorroTec.TorroTec_Resources.Resources.ResourceManager.GetString(key, TorroTec.TorroTec_Resources.Resources.Culture)
        Return If(String.IsNullOrEmpty(translated), EnglishText, translated)
    End Function

    ''' <summary>
    ''' Translates the English description of a data field.
    ''' </summary>
    Friend Function ivFieldDictTranslate(ByVal EnglishDescription As String) As String
        Return DynamicTranslator.DataField(EnglishDescription)
    End Function

    ''' <summary>
    ''' Translates the English name of an organism.
    ''' </summary>
    Friend Function ivOrganismDictTranslate(ByVal EnglishName As String) As String
        Return DynamicTranslator.Organism(EnglishName)
    End Function

    ''' <summary>
    ''' Reports a run-time error of a routine; with AskCancel the user may cancel, which IfUserCancel returns.
    ''' </summary>
    Friend Sub errMsg(ByVal TheError As ErrObject, ByVal SubName As String, ByVal ModuleName As String, Optional ByVal AskCancel As Boolean = False, Optional ByRef IfUserCancel As Boolean = False)
        Dim text As String = ModuleName & "." & SubName & ": " & TheError.Number & " " & TheError.Description
        If AskCancel Then
            IfUserCancel = (MsgBox(text, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical) = MsgBoxResult.Cancel)
        Else
            MsgBox(text, MsgBoxStyle.Critical)
        End If
    End Sub
End Module
End Namespace
