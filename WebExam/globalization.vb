Namespace Global.Resources
    ''' <summary>
    ''' 站点的文字资源（globalization.resx，编进本程序集），供各项目以 Resources.globalization 读取。
    ''' 不放在 App_GlobalResources：Mono 编译那里的资源时把引用程序集的警告当作错误。
    ''' </summary>
    Public Class globalization
        ''' <summary>
        ''' A single ResourceManager for the base name Resources.globalization in this assembly. The
        ''' provider class below reads through the same instance, so code and page markup use the
        ''' same resources.
        ''' </summary>
        Friend Shared ReadOnly manager As New System.Resources.ResourceManager("Resources.globalization", GetType(globalization).Assembly)

        Private Shared Function GetString(ByVal key As String) As String
            ' ResourceManager.GetString uses the current UI culture of the thread and returns
            ' Nothing for a key that is absent. A misspelt key therefore yields a Nothing property
            ' instead of an error, while a base name with no resources at all throws
            ' MissingManifestResourceException.
            Return manager.GetString(key)
        End Function

        ''' <summary>
        ''' Each property is a Shared ReadOnly auto-property with an initializer. Its text is read
        ''' once, when the class is first used, in the UI culture of the thread at that moment.
        ''' Later requests in other cultures get the same cached strings, so per-request culture
        ''' only shows through the provider below. Every property name equals its resource key, and
        ''' a new entry must follow that pattern.
        ''' </summary>
        Public Shared ReadOnly Property TestEmailServerFail As String = GetString("TestEmailServerFail")
        Public Shared ReadOnly Property TestEmailServerOk As String = GetString("TestEmailServerOk")
        Public Shared ReadOnly Property clientTimeError As String = GetString("clientTimeError")
        Public Shared ReadOnly Property cmsManager As String = GetString("cmsManager")
        Public Shared ReadOnly Property confirmDelete As String = GetString("confirmDelete")
        Public Shared ReadOnly Property dataerror As String = GetString("dataerror")
        Public Shared ReadOnly Property dateerror As String = GetString("dateerror")
        Public Shared ReadOnly Property departNotExsit As String = GetString("departNotExsit")
        Public Shared ReadOnly Property endCheck As String = GetString("endCheck")
        Public Shared ReadOnly Property errortimelen As String = GetString("errortimelen")
        Public Shared ReadOnly Property examIdIsExist As String = GetString("examIdIsExist")
        Public Shared ReadOnly Property examNotExist As String = GetString("examNotExist")
        Public Shared ReadOnly Property examState0 As String = GetString("examState0")
        Public Shared ReadOnly Property examState1 As String = GetString("examState1")
        Public Shared ReadOnly Property examineeKey As String = GetString("examineeKey")
        Public Shared ReadOnly Property examineeNotExsits As String = GetString("examineeNotExsits")
        Public Shared ReadOnly Property fail As String = GetString("fail")
        Public Shared ReadOnly Property fileLenZero As String = GetString("fileLenZero")
        Public Shared ReadOnly Property fileNotExists As String = GetString("fileNotExists")
        Public Shared ReadOnly Property handPaperOk As String = GetString("handPaperOk")
        Public Shared ReadOnly Property invalidExamId As String = GetString("invalidExamId")
        Public Shared ReadOnly Property mypaper As String = GetString("mypaper")
        Public Shared ReadOnly Property newUserOk As String = GetString("newUserOk")
        Public Shared ReadOnly Property nopower As String = GetString("nopower")
        Public Shared ReadOnly Property objnotexist As String = GetString("objnotexist")
        Public Shared ReadOnly Property ok As String = GetString("ok")
        Public Shared ReadOnly Property paperMode0 As String = GetString("paperMode0")
        Public Shared ReadOnly Property paperMode1 As String = GetString("paperMode1")
        Public Shared ReadOnly Property paperMode2 As String = GetString("paperMode2")
        Public Shared ReadOnly Property passwordFound As String = GetString("passwordFound")
        Public Shared ReadOnly Property passwordSended As String = GetString("passwordSended")
        Public Shared ReadOnly Property photoFormatMsg As String = GetString("photoFormatMsg")
        Public Shared ReadOnly Property productName As String = GetString("productName")
        Public Shared ReadOnly Property roleNameDepartManager As String = GetString("roleNameDepartManager")
        Public Shared ReadOnly Property roleNameGuest As String = GetString("roleNameGuest")
        Public Shared ReadOnly Property roleNameSystem As String = GetString("roleNameSystem")
        Public Shared ReadOnly Property roleNameTeacher As String = GetString("roleNameTeacher")
        Public Shared ReadOnly Property scoreis As String = GetString("scoreis")
        Public Shared ReadOnly Property standKey As String = GetString("standKey")
        Public Shared ReadOnly Property startCheck As String = GetString("startCheck")
        Public Shared ReadOnly Property success As String = GetString("success")
        Public Shared ReadOnly Property testDesribe0 As String = GetString("testDesribe0")
        Public Shared ReadOnly Property testDesribe1 As String = GetString("testDesribe1")
        Public Shared ReadOnly Property testDesribe2 As String = GetString("testDesribe2")
        Public Shared ReadOnly Property testDesribe3 As String = GetString("testDesribe3")
        Public Shared ReadOnly Property testDesribe4 As String = GetString("testDesribe4")
        Public Shared ReadOnly Property testDesribe5 As String = GetString("testDesribe5")
        Public Shared ReadOnly Property testManager As String = GetString("testManager")
        Public Shared ReadOnly Property testNotExists As String = GetString("testNotExists")
        Public Shared ReadOnly Property timeOut As String = GetString("timeOut")
        Public Shared ReadOnly Property notstartexam As String = GetString("notstartexam")
        Public Shared ReadOnly Property examOver As String = GetString("examOver")
        Public Shared ReadOnly Property enterLimitationOver As String = GetString("enterLimitationOver")
        Public Shared ReadOnly Property userIdIsFree As String = GetString("userIdIsFree")
        Public Shared ReadOnly Property userIdRegex As String = GetString("userIdRegex")
        Public Shared ReadOnly Property userIdUsed As String = GetString("userIdUsed")
        Public Shared ReadOnly Property userIsNotExsits As String = GetString("userIsNotExsits")
        Public Shared ReadOnly Property passwordError As String = GetString("passwordError")
        Public Shared ReadOnly Property userExpired As String = GetString("userExpired")
        Public Shared ReadOnly Property userPassworRestOk As String = GetString("userPassworRestOk")
        Public Shared ReadOnly Property departNotEmpty As String = GetString("departNotEmpty")
        Public Shared ReadOnly Property subjectNotEmpty As String = GetString("subjectNotEmpty")
        Public Shared ReadOnly Property selfRegClosed As String = GetString("selfRegClosed")
        Public Shared ReadOnly Property checkCodeError As String = GetString("checkCodeError")
        Public Shared ReadOnly Property emailNotMatch As String = GetString("emailNotMatch")
        Public Shared ReadOnly Property noPwdQuestion As String = GetString("noPwdQuestion")
        Public Shared ReadOnly Property answerError As String = GetString("answerError")
        Public Shared ReadOnly Property findPasswordMailSubject As String = GetString("findPasswordMailSubject")
        Public Shared ReadOnly Property findPasswordMailBody As String = GetString("findPasswordMailBody")
    End Class

    ''' <summary>
    ''' 让 GetGlobalResourceObject("globalization", 键) 读同一份资源（Web.config 的 globalization resourceProviderFactoryType）。
    ''' </summary>
    Public Class ResourceProviderFactory
        Inherits System.Web.Compilation.ResourceProviderFactory

        ''' <summary>
        ''' Only a class key ending in globalization gets the provider, so
        ''' GetGlobalResourceObject("globalization", key) reaches the same resources as the
        ''' properties above. Any other class key gets Nothing from this factory.
        ''' </summary>
        Public Overrides Function CreateGlobalResourceProvider(ByVal classKey As String) As System.Web.Compilation.IResourceProvider
            If classKey.EndsWith("globalization") Then Return New Provider()
            Return Nothing
        End Function

        Public Overrides Function CreateLocalResourceProvider(ByVal virtualPath As String) As System.Web.Compilation.IResourceProvider
            ' Page-local resources are not served; this factory returns Nothing for every virtual
            ' path.
            Return Nothing
        End Function

        ''' <summary>
        ''' Holds no state of its own. All lookups go to the shared manager of globalization, so a
        ''' new instance per class key costs nothing.
        ''' </summary>
        Private Class Provider
            Implements System.Web.Compilation.IResourceProvider

            Public Function GetObject(ByVal resourceKey As String, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Web.Compilation.IResourceProvider.GetObject
                ' Unlike the cached properties, this passes the culture ASP.NET supplies, so
                ' markup expressions follow the culture of each request. When culture is Nothing,
                ' ResourceManager uses the current UI culture. A missing key gives Nothing.
                Return globalization.manager.GetObject(resourceKey, culture)
            End Function

            Public ReadOnly Property ResourceReader As System.Resources.IResourceReader Implements System.Web.Compilation.IResourceProvider.ResourceReader
                Get
                    ' No reader is offered, so the resources can be looked up by key through
                    ' GetObject but not enumerated.
                    Return Nothing
                End Get
            End Property
        End Class
    End Class
End Namespace
