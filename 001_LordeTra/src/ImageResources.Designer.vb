Option Strict On
Option Explicit On

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module ImageResources

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    Friend Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(StringTable.GetString(-1894360049), GetType(ImageResources).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    Friend Function GetResourceCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    Friend Sub SetResourceCulture(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    Friend Function GetBitmapResource1() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359949), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource2() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359972), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource3() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359988), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource4() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359621), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource5() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359647), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource6() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359668), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource7() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359561), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource8() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359591), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource9() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359609), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource10() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359762), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource11() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359788), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource12() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359807), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource13() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359703), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource14() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359719), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource15() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359736), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource16() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359380), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource17() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359401), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource18() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359304), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource19() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359332), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource20() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359349), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource21() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359498), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource22() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359522), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource23() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359545), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource24() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359445), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource25() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359476), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource26() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359115), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource27() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359134), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource28() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359162), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource29() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359054), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource30() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359077), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource31() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359104), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource32() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359254), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource33() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359280), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource34() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359183), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource35() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359202), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource36() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894359225), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource37() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360914), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource38() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360943), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource39() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360839), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource40() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360861), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource41() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360889), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource42() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361048), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource43() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361075), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource44() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360967), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource45() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360988), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource46() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361016), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource47() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360654), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource48() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360687), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource49() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360583), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource50() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360607), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource51() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360629), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource52() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360783), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource53() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360808), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetByteArrayResource1() As Byte()
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360822), resourceCulture)
        Return CType(obj, Byte())
    End Function

    Friend Function GetByteArrayResource2() As Byte()
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360720), resourceCulture)
        Return CType(obj, Byte())
    End Function

    Friend Function GetBitmapResource54() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360738), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource55() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360756), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource56() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360396), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource57() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360420), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource58() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360442), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource59() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360345), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource60() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360376), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource61() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360533), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource62() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360571), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource63() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360465), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource64() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360497), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource65() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360142), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource66() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360172), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource67() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360075), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource68() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360098), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource69() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360125), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource70() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360285), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource71() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360318), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource72() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360223), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource73() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894360251), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource74() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361944), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource75() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361971), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource76() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361871), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource77() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361893), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource78() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361916), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource79() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362064), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource80() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362093), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource81() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361985), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource82() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362016), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource83() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362048), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource84() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361688), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource85() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361714), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource86() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361616), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource87() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361637), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource88() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361663), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource89() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361810), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource90() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361844), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource91() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361751), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource92() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361776), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource93() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361414), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource94() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361450), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource95() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361353), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource96() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361381), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource97() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361405), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource98() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361549), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource99() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361570), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource100() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361590), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource101() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361485), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource102() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361509), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource103() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361535), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource104() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361180), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource105() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361204), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource106() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361100), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource107() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361120), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource108() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361140), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource109() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361285), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource110() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361309), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource111() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361343), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource112() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894361245), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource113() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362947), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource114() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362974), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource115() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894363005), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource116() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362908), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource117() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362931), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource118() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894363087), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource119() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894363110), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource120() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894363014), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource121() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894363029), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource122() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894363049), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource123() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894363070), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource124() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362715), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource125() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362737), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource126() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362634), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource127() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362667), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource128() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362820), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource129() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362833), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource130() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362853), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource131() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362879), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource132() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362774), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource133() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362801), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource134() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362446), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource135() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362478), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource136() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362374), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource137() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362406), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource138() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362565), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource139() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362596), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource140() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362614), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource141() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362512), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource142() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362540), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource143() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362558), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource144() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362203), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource145() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362232), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource146() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362132), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource147() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362157), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource148() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362307), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource149() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362324), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource150() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362338), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource151() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362358), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource152() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362251), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource153() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362268), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource154() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894362291), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource155() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355782), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource156() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355807), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource157() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355828), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource158() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355719), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource159() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355740), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource160() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355761), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource161() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355920), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource162() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355946), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource163() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355846), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource164() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355873), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource165() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355901), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource166() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355537), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource167() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355557), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource168() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355584), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource169() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355479), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource170() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355499), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource171() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355520), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource172() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355676), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource173() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355704), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource174() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355592), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource175() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355616), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource176() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355629), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource177() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355267), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource178() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355285), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource179() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355312), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource180() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355203), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource181() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355221), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource182() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355248), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource183() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355394), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource184() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355413), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource185() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355434), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource186() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355331), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBitmapResource187() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringTable.GetString(-1894355344), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
End Module
