Namespace Brirezo
''' <summary>The zone print template: folder, file name, extension, sign and check images, from appSettings "ProjectSetting.FileAddress.RelativePath.Member".</summary>
Public Class ProjectSetting
    Public Class FileAddress
        Public Class RelativePath
            ''' <summary>
            ''' The trailing backslash lets ZoneFilesFolder &amp; ZonePrint &amp; HtmlExtension join
            ''' into Zone\ZonePrint.html. An override without it would run the folder and file names
            ''' together.
            ''' </summary>
            Public Shared ZoneFilesFolder As String = SettingReader.Read("ProjectSetting.FileAddress.RelativePath.ZoneFilesFolder", "Zone\")
            Public Shared ZonePrint As String = SettingReader.Read("ProjectSetting.FileAddress.RelativePath.ZonePrint", "ZonePrint")
            Public Shared HtmlExtension As String = SettingReader.Read("ProjectSetting.FileAddress.RelativePath.HtmlExtension", ".html")
            ''' <summary>
            ''' SignImage and CheckImage already carry the Zone\ folder, so changing ZoneFilesFolder
            ''' alone does not move them.
            ''' </summary>
            Public Shared SignImage As String = SettingReader.Read("ProjectSetting.FileAddress.RelativePath.SignImage", "Zone\Sign.jpg")
            Public Shared CheckImage As String = SettingReader.Read("ProjectSetting.FileAddress.RelativePath.CheckImage", "Zone\Check.jpg")
        End Class
    End Class
End Class
End Namespace
