Imports Microsoft.CognitiveServices.Speech

''' <summary>
''' The speech that the web pages' scripts start and stop: one synthesizer shared by them.
''' </summary>
Friend Module PageSpeech
    Public Speaking As Boolean = False
    Public SpeechSynthesizer As SpeechSynthesizer

    ''' <summary>Makes the synthesizer ready with the speech key and region of the settings, as the Speech window does.</summary>
    Public Sub CheckSpeaker()
        If SpeechSynthesizer IsNot Nothing Then Return
        Dim key = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401781832), String.Empty, String.Empty, String.Empty)
        If key = String.Empty Then
            Module1.ShowToast(StringTable.Lookup(401791995), StringTable.Lookup(401783296))
            Return
        End If
        SpeechSynthesizer = New SpeechSynthesizer(SpeechConfig.FromSubscription(key, StringTable.Lookup(401781880)))
    End Sub
End Module
