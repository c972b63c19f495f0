Option Explicit On
Option Strict On

Namespace CALNEVIO.CALSAZA.Library

    ''' <summary>
    ''' Decides whether an organism code counts as a positive bacterial culture.
    ''' </summary>
    Class BacterialCultureResult

#Region " Member Variables "

        '' Hash set of "negative" organisms
        Private Shared NegativeOrganisms As HashSet(Of String)

#End Region

#Region " Public Methods "

        Public Shared Sub Initialize()

            '' Create hash set if it does not yet exist
            If (NegativeOrganisms Is Nothing) Then NegativeOrganisms = GenerateNegativeOrganisms()

        End Sub

        ''' <summary>
        ''' Returns True only for a non-empty code that is not in the negative set. For example,
        ''' "XXX" is lowered to "xxx" and gives False. The code must not be Nothing, because
        ''' ToLowerInvariant runs before the empty check.
        ''' </summary>
        Public Shared Function DetermineCultureResult(ByVal organism As String) As Boolean

            ''Initialize hash set
            Initialize()

            '' Convert organism to lowercase for comparison
            organism = organism.ToLowerInvariant()

            '' Organism may not be positive if it is empty or is found in the set
            Dim notPositive As Boolean = String.IsNullOrEmpty(organism)
            If (Not notPositive) Then
                notPositive = NegativeOrganisms.Contains(organism)
            End If

            Return (Not notPositive)

        End Function


#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Entries must be lowercase because the input is lowercased before lookup. An uppercase
        ''' entry here would never match.
        ''' </summary>
        Private Shared Function GenerateNegativeOrganisms() As HashSet(Of String)

            '' Instantiate Set 
            Dim negativeOrganismSet As New HashSet(Of String)

            '' Add negative organisms
            With negativeOrganismSet
                .Add("xxx")
                .Add("xaf")
                .Add("xab")
                .Add("xcd")
                .Add("xca")
                .Add("xch")
                .Add("xep")
                .Add("xfu")
                .Add("xia")
                .Add("xib")
                .Add("xic")
                .Add("xiv")
                .Add("xle")
                .Add("xmr")
                .Add("xmy")
                .Add("xgo")
                .Add("xgc")
                .Add("xop")
                .Add("xpa")
                .Add("xpl")
                .Add("xsa")
                .Add("xsg")
                .Add("xvr")
            End With

            Return negativeOrganismSet

        End Function

#End Region

    End Class

End Namespace
