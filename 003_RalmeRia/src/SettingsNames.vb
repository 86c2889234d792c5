''' <summary>
''' Group and key names of the Word settings in the shared settings file.
''' </summary>
Friend Module SettingsNames
    ''' <summary>
    ''' Names starting 文件名_ are group names and names starting 键名_ are key names. Each value is only
    ''' the part after that prefix. The stored text is the value, not the constant's name, so
    ''' changing a value makes settings saved under the old text unreachable by that constant.
    ''' </summary>
    Public Const 文件名_软件设置 As String = "软件设置"
    Public Const 文件名_软件信息 As String = "软件信息"
    Public Const 键名_个人UCN As String = "个人UCN"
    Public Const 键名_字体设置 As String = "字体设置"
    Public Const 键名_对比删除文字 As String = "对比删除文字"
    Public Const 键名_对比删除表格 As String = "对比删除表格"
    Public Const 键名_对比插入空格 As String = "对比插入空格"
    Public Const 键名_对比插入表格 As String = "对比插入表格"
    Public Const 键名_工作内容列表名_倒_页 As String = "工作内容列表名_倒_页"
    ''' <summary>
    ''' Here the value also leaves out the 软件设置_ part of the name. The key is stored as just 自定义字体名,
    ''' and the same holds for the other 键名_软件设置_ constants below.
    ''' </summary>
    Public Const 键名_软件设置_自定义字体名 As String = "自定义字体名"
    Public Const 键名_软件设置_自定文字 As String = "自定文字"
    Public Const 键名_软件设置_自定文字保持表格宽 As String = "自定文字保持表格宽"
    Public Const 键名_软件设置_自定文字字号 As String = "自定文字字号"
    Public Const 键名_软件设置_自定文字段前间距 As String = "自定文字段前间距"
    Public Const 键名_软件设置_自定文字表格内字体 As String = "自定文字表格内字体"
    Public Const 键名_软件设置_自定文字页面外留白 As String = "自定文字页面外留白"
    Public Const 键名_默认路径_Excel As String = "默认路径_Excel"
    Public Const 键名_默认路径_Word As String = "默认路径_Word"
    Public Const 键名_默认路径_规则跟随 As String = "默认路径_规则跟随"
    Public Const 键名_默认路径_通用行政书 As String = "默认路径_通用行政书"
End Module
