' Rewrites the ACCESS and PUBLIC CDATA values of a NEWCOMPANY block. DoReplace matches one regex,
' copies the text around each captured value into NewText, and puts ReplaceText in place of any
' value equal to SearchText, ignoring case. Progress is logged in German into Result, which keeps
' growing across calls, while NewText is rebuilt on each call.
Imports System.Text.RegularExpressions
Imports System.Text


Public Class RegularPatcher

    Private m_sRegExp As String = "<NEWCOMPANY>.*<ACCESS><!\[CDATA\[(?<Wert1>.*)]]><PUBLIC><!\[CDATA\[(?<Wert2>.*)]]></PUBLIC>.*</NEWCOMPANY>"
    ''' <summary>
    ''' With Singleline the .* parts cross line breaks, and because they are greedy each capture
    ''' ends at the last delimiter that still lets the pattern match.
    ''' </summary>
    Private m_oRegExp As New Regex(m_sRegExp, RegexOptions.Singleline)
    Private m_sResult As String = String.Empty
    Private m_oNewText As New StringBuilder


    Public Function DoReplace(ByVal InputText As String, ByVal SearchText As String, ByVal ReplaceText As String) As Integer
        Dim iChanges As Integer = 0

        Dim iGroupIndex As Integer
        Dim iMatchIndex As Integer
        Dim iLastValueIndex As Integer

        Dim oGroup As Group
        Dim oGroupCollection As GroupCollection
        Dim oMatch As Match
        Dim oMatchCollection As MatchCollection

        oMatchCollection = m_oRegExp.Matches(InputText)


        AddResult("Anzahl Matches: " & oMatchCollection.Count)
        iMatchIndex = 1
        ' Emptied on every call, so when nothing matches NewText is empty rather than the input.
        m_oNewText.Remove(0, m_oNewText.Length)
        For Each oMatch In oMatchCollection

            AddResult(String.Format("{0}. Match (StartIndex={1}, Länge={2})", iMatchIndex, oMatch.Index, oMatch.Length))

            oGroupCollection = oMatch.Groups

            iGroupIndex = 0
            iLastValueIndex = 0
            AddResult("Anzahl Groups: " & oGroupCollection.Count - 1)
            For Each oGroup In oGroupCollection

                ' Group 0 is the whole match; groups 1 and 2 are Wert1 and Wert2, in pattern
                ' order.
                If iGroupIndex > 0 Then

                    AddResult(String.Format("{0}. Group (StartIndex={1}, Länge={2}): ", iGroupIndex, oGroup.Index, oGroup.Length))
                    AddResult(String.Format("Value='{0}'", oGroup.Value))

                    ' Copies unchanged text from the input start, or from the end of the previous
                    ' value, up to this group; for example Substring(0, 29) when Wert1 starts at
                    ' index 29.
                    m_oNewText.Append(InputText.Substring(iLastValueIndex, oGroup.Index - iLastValueIndex))
                    If String.Compare(SearchText, oGroup.Value, True) = 0 Then
                        AddResult(String.Format("NewValue='{0}'", ReplaceText))
                        m_oNewText.Append(ReplaceText)
                        iChanges += 1
                    Else
                        m_oNewText.Append(oGroup.Value)
                    End If

                    iLastValueIndex = oGroup.Index + oGroup.Value.Length

                End If
                iGroupIndex += 1
            Next
            ' Appends whatever follows the last value, such as the closing tags.
            If iLastValueIndex < InputText.Length - 1 Then
                m_oNewText.Append(InputText.Substring(iLastValueIndex, InputText.Length - iLastValueIndex))
            End If
            iMatchIndex += 1
        Next
        AddResult("Anzahl Änderungen: " & iChanges)

        Return iChanges

    End Function


    Public ReadOnly Property Result() As String
        Get
            Return m_sResult
        End Get
    End Property


    Public ReadOnly Property NewText() As String
        Get
            Return m_oNewText.ToString
        End Get
    End Property


    Private Sub AddResult(ByVal Message As String)
        If m_sResult <> String.Empty Then
            m_sResult &= ControlChars.CrLf
        End If
        m_sResult &= Message
    End Sub

End Class
