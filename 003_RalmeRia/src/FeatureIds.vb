''' <summary>
''' Feature ids that the licence grants (Auth.Auths) to the Word parts.
''' </summary>
Friend Module FeatureIds
    ''' <summary>Automatic layout of a document.</summary>
    Public Const AutoLayout As String = "Auto2"
    ''' <summary>Text made into drawn words.</summary>
    Public Const TextGeneration As String = "文字生成"
    ''' <summary>The layout presets of the user's own unit.</summary>
    Public Const Base_所属单位 As String = "所属单位"
End Module
