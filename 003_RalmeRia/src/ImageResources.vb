''' <summary>
''' The add-in's resources (ImageResources.resx): the ribbon XML of each host, the splash font and images.
''' </summary>
Friend NotInheritable Class ImageResources
    Private Shared manager As Resources.ResourceManager

    Friend Shared ReadOnly Property ResourceManager As Resources.ResourceManager
        Get
            If manager Is Nothing Then manager = New Resources.ResourceManager("RalmeRia.ImageResources", GetType(ImageResources).Assembly)
            Return manager
        End Get
    End Property

    Friend Shared Function get_xmlstr() As String
        Return ResourceManager.GetString("xmlstr")
    End Function

    ''' <summary>The ribbon XML of the add-in in Word.</summary>
    Friend Shared Function get_xmlstrWord() As String
        Return ResourceManager.GetString("xmlstrWord")
    End Function

    ''' <summary>The ribbon XML of the add-in in PowerPoint.</summary>
    Friend Shared Function get_xmlstrPowerPoint() As String
        Return ResourceManager.GetString("xmlstrPowerPoint")
    End Function

    Friend Shared Function Automation() As Bitmap
        Return CType(ResourceManager.GetObject("Automation"), Bitmap)
    End Function
End Class
