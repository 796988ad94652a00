Imports System.Xml.XPath
Imports System.Runtime.InteropServices
Imports System.Reflection

''' <summary>
''' Shared helpers that read strings, images and numbers from the "&lt;namespace&gt;.Resources"
''' resource set of the entry assembly, or of an assembly passed in. The derived theme colors are
''' computed once and cached in shared fields.
''' </summary>
Public Class AssemblyUtility
    ''' <summary>
    ''' Joins a form name with an item name, so form "MainForm" and item "Text" give the resource
    ''' key "MainForm_Text".
    ''' </summary>
    Private Const ResourceNameFormat As String = "{0}_{1}"
    Private Const BaseColorName As String = "BaseColorName"
    ''' <summary>
    ''' Filled lazily on first access and then shared by all callers. Nothing synchronizes this
    ''' between threads.
    ''' </summary>
    Private Shared _questionExtensions As List(Of String)
    ''' <summary>
    ''' Color.Transparent marks "not computed yet" for this field and the three below. The Get
    ''' methods compute a color only while the field still equals that value.
    ''' </summary>
    Private Shared BaseColor As Color = Color.Transparent
    Private Shared BaseSubColor As Color = Color.Transparent
    Private Shared BaseSubColorForWhite As Color = Color.Transparent
    Private Shared BaseSubColorForWhiteLight As Color = Color.Transparent

    Public Shared ReadOnly Property QuestionExtensions As List(Of String)
        Get
            If _questionExtensions Is Nothing Then
                _questionExtensions = New List(Of String)
                ' The resource is a comma-separated list of file name formats. Each one is
                ' formatted with two empty arguments and only its extension is kept, so
                ' "{0}{1}.abc,{0}{1}.xyz" yields ".abc" and ".xyz".
                Dim fileNameFormat = String.Format(GetResourceText(ResourceNames.QuestionFileNameFormat), String.Empty, String.Empty)
                For Each fileName In fileNameFormat.Split(","c)
                    _questionExtensions.Add(IO.Path.GetExtension(fileName))
                Next
            End If

            Return _questionExtensions
        End Get
    End Property

    ''' <summary>
    ''' True when there is no managed entry assembly, as when a form is hosted in the Windows Forms
    ''' designer. Other members use this to return fixed defaults instead of reading resources.
    ''' </summary>
    Public Shared ReadOnly Property IsDesignMode As Boolean
        Get
            Dim entryAssembly = Assembly.GetEntryAssembly
            If entryAssembly Is Nothing Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public Shared Function GetNamespace(Optional targetAssembly As Assembly = Nothing) As String
        Dim sourceAssembly As Assembly
        If targetAssembly Is Nothing Then
            sourceAssembly = System.Reflection.Assembly.GetEntryAssembly()
        Else
            sourceAssembly = targetAssembly
        End If

        ' Takes the namespace of the first type in the exported-types array. It throws
        ' IndexOutOfRangeException when the assembly exports no public types, and every resource
        ' lookup depends on this name.
        Return sourceAssembly.GetExportedTypes(0).Namespace
    End Function

    Public Shared Function GetResourceMosIcon(Optional targetAssembly As Assembly = Nothing) As Icon
        Dim sourceAssembly As Assembly
        If targetAssembly Is Nothing Then
            sourceAssembly = System.Reflection.Assembly.GetEntryAssembly()
        Else
            sourceAssembly = targetAssembly
        End If

        Dim manager = New Resources.ResourceManager(GetNamespace(sourceAssembly) & ".Resources", sourceAssembly)
        ' GetObject returns Object, which is converted to Icon. A missing "MosIcon" resource gives
        ' Nothing.
        Return manager.GetObject("MosIcon")
    End Function

    ''' <summary>
    ''' The assembly argument matters only on the first successful call. After that the cached color
    ''' is returned no matter which assembly is passed.
    ''' </summary>
    Public Shared Function GetBaseColor(Optional targetAssembly As Assembly = Nothing) As Color
        Dim sourceAssembly As Assembly
        If targetAssembly Is Nothing Then
            sourceAssembly = System.Reflection.Assembly.GetEntryAssembly()
        Else
            sourceAssembly = targetAssembly
        End If

        If BaseColor = Color.Transparent Then
            Dim baseColorString = GetResourceText(BaseColorName, sourceAssembly)

            ' GetResourceText returns Nothing for a missing key and String.Empty when there is no
            ' entry assembly, so both cases fall back to the built-in default.
            If String.IsNullOrEmpty(baseColorString) Then
                baseColorString = "#87b0b8"
            End If

            Dim htmlColor = ColorTranslator.FromHtml(baseColorString)

            BaseColor = htmlColor

        End If

        Return BaseColor
    End Function

    ''' <summary>
    ''' Lightens the base color by 33 per channel and caches the result. R is a Byte but 33 is an
    ''' Integer, so the sum is an Integer and cannot overflow before the clamp: R 200 gives 233, and
    ''' R 240 gives 273, clamped to 255.
    ''' </summary>
    Public Shared Function GetBaseSubColor() As Color
        If BaseSubColor = Color.Transparent Then
            Dim mainColor = GetBaseColor()

            Dim r = mainColor.R + 33
            Dim g = mainColor.G + 33
            Dim b = mainColor.B + 33

            If 255 < r Then
                r = 255
            End If
            If 255 < g Then
                g = 255
            End If
            If 255 < b Then
                b = 255
            End If

            ' The three-argument FromArgb always produces an opaque color (alpha 255), whatever
            ' alpha the base color had.
            BaseSubColor = Color.FromArgb(r, g, b)

        End If

        Return BaseSubColor
    End Function

    ''' <summary>
    ''' Uses different offsets per channel, so the result is lighter and also shifts in hue. For
    ''' example, R 100 becomes 226 and G 100 becomes 198, each clamped at 255.
    ''' </summary>
    Public Shared Function GetBaseSubColorForWhite() As Color
        If BaseSubColorForWhite = Color.Transparent Then
            Dim mainColor = GetBaseColor()

            Dim r = mainColor.R + 126
            Dim g = mainColor.G + 98
            Dim b = mainColor.B + 113

            If 255 < r Then
                r = 255
            End If
            If 255 < g Then
                g = 255
            End If
            If 255 < b Then
                b = 255
            End If

            BaseSubColorForWhite = Color.FromArgb(r, g, b)
        End If

        Return BaseSubColorForWhite
    End Function

    ''' <summary>
    ''' Same scheme with offsets 40 larger, so channels hit the 255 clamp sooner: R 100 gives 266,
    ''' clamped to 255.
    ''' </summary>
    Public Shared Function GetBaseSubColorForWhiteLight() As Color
        If BaseSubColorForWhiteLight = Color.Transparent Then
            Dim mainColor = GetBaseColor()

            Dim r = mainColor.R + 166
            Dim g = mainColor.G + 138
            Dim b = mainColor.B + 153

            If 255 < r Then
                r = 255
            End If
            If 255 < g Then
                g = 255
            End If
            If 255 < b Then
                b = 255
            End If

            BaseSubColorForWhiteLight = Color.FromArgb(r, g, b)
        End If

        Return BaseSubColorForWhiteLight
    End Function

    ''' <summary>
    ''' Returns a fixed 700 in design mode so forms can render without resources. Otherwise the
    ''' "SuccessPoint" resource must be numeric or this throws. IsNumeric accepts decimals, and CInt
    ''' then rounds half to even, so "700.5" gives 700.
    ''' </summary>
    Public Shared Function GetSuccessPoint() As Integer
        If IsDesignMode = True Then
            Return 700
        End If

        Dim successPointString = GetResourceText("SuccessPoint")
        If String.IsNullOrEmpty(successPointString) OrElse Not IsNumeric(successPointString) Then
            Throw New Exception("リソースファイルにテスト合格点を定義してください。")
        End If
        Return CInt(successPointString)
    End Function

    ''' <summary>
    ''' Same rules as GetSuccessPoint, with 1000 as the design-mode value and "FullPoint" as the
    ''' resource key.
    ''' </summary>
    Public Shared Function GetFullPoint() As Integer
        If IsDesignMode = True Then
            Return 1000
        End If

        Dim fullPointString = GetResourceText("FullPoint")

        If String.IsNullOrEmpty(fullPointString) OrElse Not IsNumeric(fullPointString) Then
            Throw New Exception("リソースファイルにテストの満点を定義してください。")
        End If

        Return CInt(fullPointString)
    End Function

    ''' <summary>
    ''' Has no design-mode fallback, so it throws whenever the "RealModeTimeLimit" resource is
    ''' missing or not numeric, including inside the designer.
    ''' </summary>
    Public Shared Function GetRealModeTimeLimit() As Integer
        Dim fullPointString = GetResourceText("RealModeTimeLimit")

        If String.IsNullOrEmpty(fullPointString) OrElse Not IsNumeric(fullPointString) Then
            Throw New Exception("リソースファイルに本番モードの制限時間[分]を定義してください。")
        End If

        Return CInt(fullPointString)
    End Function

    ''' <summary>
    ''' Reads the "&lt;FormName&gt;_Text" resource for the given form.
    ''' </summary>
    Public Shared Function GetFormText(ByVal caller As Form) As String
        Return GetResourceText(String.Format(ResourceNameFormat, caller.Name, "Text"))
    End Function

    ''' <summary>
    ''' Uses the enum member name itself as the resource key.
    ''' </summary>
    Friend Shared Function GetMessageText(ByVal messageType As MessageTypes) As String
        Return GetResourceText(messageType.ToString)
    End Function

    Friend Shared Function GetResourceText(ByVal resourceName As ResourceNames) As String
        Return GetResourceText(resourceName.ToString)
    End Function

    ''' <summary>
    ''' The common lookup behind the other text getters. It returns String.Empty when no assembly is
    ''' available and Nothing when the key is absent. A new ResourceManager is built on every call,
    ''' and the string is resolved for the current UI culture.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal name As String, Optional ByVal targetAssembly As Assembly = Nothing) As String
        Dim sourceAssembly As Assembly
        If targetAssembly Is Nothing Then
            sourceAssembly = System.Reflection.Assembly.GetEntryAssembly()
        Else
            sourceAssembly = targetAssembly
        End If

        If sourceAssembly Is Nothing Then
            Return String.Empty
        End If

        Dim manager = New Resources.ResourceManager(GetNamespace(sourceAssembly) & ".Resources", sourceAssembly)
        Return manager.GetString(name)
    End Function

    ''' <summary>
    ''' Builds the key from the form name and the enum member name, for example "MainForm_Title".
    ''' </summary>
    Public Shared Function GetResourceText(ByVal caller As Form, ByVal name As [Enum]) As String
        Return GetResourceText(String.Format(ResourceNameFormat, caller.Name, name.ToString))
    End Function

    Public Shared Function GetApplicationName(Optional targetAssembly As Assembly = Nothing) As String
        Dim sourceAssembly As Assembly
        If targetAssembly Is Nothing Then
            sourceAssembly = System.Reflection.Assembly.GetEntryAssembly()
        Else
            sourceAssembly = targetAssembly
        End If

        ' The assembly must carry AssemblyProductAttribute. Without it GetCustomAttribute returns
        ' Nothing and reading Product throws.
        Dim productAttribute = CType(Attribute.GetCustomAttribute(sourceAssembly, GetType(AssemblyProductAttribute)), AssemblyProductAttribute)
        Return productAttribute.Product
    End Function

    Public Shared Function GetCourseApplicationExtension() As String
        Return GetResourceText("CourseApplicationExtension")
    End Function

    Public Shared Function GetCourseName() As String
        Return GetResourceText("CourseName")
    End Function

    Public Shared Function GetMovieFileNameFormat() As String
        Return GetResourceText("MovieFileNameFormat")
    End Function

    Public Shared Function GetInstructionBaseFormat() As String
        Return GetResourceText("InstructionBase")
    End Function

    ''' <summary>
    ''' Only the exact resource text "not supported" turns movies off. A missing resource gives
    ''' Nothing, which does not equal that text, so the method returns True.
    ''' </summary>
    Public Shared Function HasMovie() As Boolean
        Return Not "not supported".Equals(GetMovieFileNameFormat)
    End Function

    Public Shared Function GetResourceBitmap(ByVal name As String, Optional ByVal targetAssembly As Assembly = Nothing) As Bitmap
        Dim sourceAssembly As Assembly
        If targetAssembly Is Nothing Then
            sourceAssembly = System.Reflection.Assembly.GetEntryAssembly()
        Else
            sourceAssembly = targetAssembly
        End If

        Dim manager = New Resources.ResourceManager(GetNamespace(sourceAssembly) & ".Resources", sourceAssembly)
        Return manager.GetObject(name)
    End Function

    ''' <summary>
    ''' Looks the bitmap up in the entry assembly under the enum member name.
    ''' </summary>
    Public Shared Function GetResourceBitmap(ByVal name As [Enum]) As Bitmap
        Return GetResourceBitmap(name.ToString)
    End Function

    Public Shared Function GetResourceBitmap(ByVal caller As Form, ByVal name As [Enum]) As Bitmap
        Return GetResourceBitmap(String.Format(ResourceNameFormat, caller.Name, name.ToString))
    End Function

    ''' <summary>
    ''' Creates a type by name from the entry assembly's namespace, so "Q1Verifier" becomes
    ''' "&lt;namespace&gt;.Q1Verifier". The type needs a public parameterless constructor. The
    ''' result is Nothing when the type is not found or does not derive from AbstractVerifier.
    ''' </summary>
    Public Shared Function GetVerifier(ByVal name As String) As AbstractVerifier
        Dim entryAssembly = Assembly.GetEntryAssembly
        Dim targetObject = entryAssembly.CreateInstance(AssemblyUtility.GetNamespace() & "." & name)

        If TypeOf targetObject Is AbstractVerifier Then
            Return DirectCast(targetObject, AbstractVerifier)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same late-bound creation as GetVerifier, accepting only AbstractSettingsWorker instances.
    ''' </summary>
    Public Shared Function GetSettingsWorker(ByVal name As String) As AbstractSettingsWorker
        Dim entryAssembly = Assembly.GetEntryAssembly
        Dim targetObject = entryAssembly.CreateInstance(AssemblyUtility.GetNamespace() & "." & name)

        If TypeOf targetObject Is AbstractSettingsWorker Then
            Return DirectCast(targetObject, AbstractSettingsWorker)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same late-bound creation, but the office manager is also attached to the worker before it is
    ''' returned, so callers get a worker that is ready to use.
    ''' </summary>
    Public Shared Function GetStartupWorker(ByVal name As String, ByVal officeManager As AbstractOfficeManager) As AbstractStartupWorker
        Dim entryAssembly = Assembly.GetEntryAssembly
        Dim targetObject = entryAssembly.CreateInstance(AssemblyUtility.GetNamespace() & "." & name)

        If TypeOf targetObject Is AbstractStartupWorker Then
            Dim startupWorker = DirectCast(targetObject, AbstractStartupWorker)
            startupWorker.OfficeManager = officeManager
            Return startupWorker
        End If

        Return Nothing
    End Function

End Class
