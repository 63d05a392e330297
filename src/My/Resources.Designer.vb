Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource module, for looking up localized strings, etc.
    '''  It is a Module, so that its members are reached both as My.Resources.X and as
    '''  My.Resources.Resources.X.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZallaLor.MathResourceStudio5.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _New() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_New", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property About1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("About1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Addition() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Addition", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property BadImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BadImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property cart64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("cart64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Clock() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Clock", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Collapse_All() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Collapse_All", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property colon_division() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("colon_division", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Control_Check_Box() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Control_Check_Box", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Copy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Copy", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Copy16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Copy16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CopyItem_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CopyItem_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cut() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cut", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Cut16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Cut16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property CutItem16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CutItem16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DB_First() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DB_First", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DB_Last() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DB_Last", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DB_Next() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DB_Next", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DB_Previous() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DB_Previous", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property dbTable_Edit32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dbTable_Edit32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DefaultHeaderImage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DefaultHeaderImage", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DefaultImageSize16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DefaultImageSize16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Delete16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DeleteItem16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DeleteItem16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property digitgrouping() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("digitgrouping", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property division() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("division", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property division_european() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("division_european", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property division_standard() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("division_standard", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Execute16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Execute16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Expand_All() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Expand_All", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_01", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_02", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_05", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_100() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_100", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_200() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_200", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_25", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_obverse_50() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_obverse_50", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_01() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_01", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_02", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_05() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_05", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_10", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_100() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_100", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_200() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_200", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_25", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GEN_reverse_50() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GEN_reverse_50", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GenerateAll161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GenerateAll161", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property graphprogressionarc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("graphprogressionarc", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property graphprogressionascend() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("graphprogressionascend", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property graphprogressiondescend() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("graphprogressiondescend", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property graphprogressionrandom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("graphprogressionrandom", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property graphprogressionreversearc() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("graphprogressionreversearc", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Help32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Help64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Help_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_Add() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Image_Add", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Image_Delete", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Image_Resize() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Image_Resize", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ImageDecrease() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ImageDecrease", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ImageIncrease() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ImageIncrease", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Import_Text() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Import_Text", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Add..
        '''</summary>
        Friend ReadOnly Property InstructionsAddition() As String
            Get
                Return ResourceManager.GetString("InstructionsAddition", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Complete the graph..
        '''</summary>
        Friend ReadOnly Property InstructionsCompleteGraph() As String
            Get
                Return ResourceManager.GetString("InstructionsCompleteGraph", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Divide..
        '''</summary>
        Friend ReadOnly Property InstructionsDivision() As String
            Get
                Return ResourceManager.GetString("InstructionsDivision", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Multiply..
        '''</summary>
        Friend ReadOnly Property InstructionsMultiplication() As String
            Get
                Return ResourceManager.GetString("InstructionsMultiplication", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Subtract..
        '''</summary>
        Friend ReadOnly Property InstructionsSubtraction() As String
            Get
                Return ResourceManager.GetString("InstructionsSubtraction", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Complete the table..
        '''</summary>
        Friend ReadOnly Property InstructionsTable() As String
            Get
                Return ResourceManager.GetString("InstructionsTable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Area = .
        '''</summary>
        Friend ReadOnly Property LabelArea() As String
            Get
                Return ResourceManager.GetString("LabelArea", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Perimeter = .
        '''</summary>
        Friend ReadOnly Property LabelPerimeter() As String
            Get
                Return ResourceManager.GetString("LabelPerimeter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Side = .
        '''</summary>
        Friend ReadOnly Property LabelSide() As String
            Get
                Return ResourceManager.GetString("LabelSide", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to  .
        '''</summary>
        Friend ReadOnly Property LabelSpace() As String
            Get
                Return ResourceManager.GetString("LabelSpace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Arabic value:.
        '''</summary>
        Friend ReadOnly Property LabelValueArabic() As String
            Get
                Return ResourceManager.GetString("LabelValueArabic", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Roman numeral value:.
        '''</summary>
        Friend ReadOnly Property LabelValueRoman() As String
            Get
                Return ResourceManager.GetString("LabelValueRoman", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lifesaver64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lifesaver64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("logo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The base must be between -999 and 999..
        '''</summary>
        Friend ReadOnly Property MessageBaseMustBeBetween() As String
            Get
                Return ResourceManager.GetString("MessageBaseMustBeBetween", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to close the current collection?.
        '''</summary>
        Friend ReadOnly Property MessageCloseTheCurrentCollection1() As String
            Get
                Return ResourceManager.GetString("MessageCloseTheCurrentCollection1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Click Yes to replace the current collection, No to add the imported items to it, or Cancel to stop..
        '''</summary>
        Friend ReadOnly Property MessageCloseTheCurrentCollection2() As String
            Get
                Return ResourceManager.GetString("MessageCloseTheCurrentCollection2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The design group cannot be opened..
        '''</summary>
        Friend ReadOnly Property MessageDesignGroupCannotBeOpened() As String
            Get
                Return ResourceManager.GetString("MessageDesignGroupCannotBeOpened", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The document file cannot be opened..
        '''</summary>
        Friend ReadOnly Property MessageDocumentFileCannotBeOpened() As String
            Get
                Return ResourceManager.GetString("MessageDocumentFileCannotBeOpened", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Some exercise sets contain duplicate exercises:.
        '''</summary>
        Friend ReadOnly Property MessageDuplicateExercises() As String
            Get
                Return ResourceManager.GetString("MessageDuplicateExercises", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The exponent must be between -9 and 9..
        '''</summary>
        Friend ReadOnly Property MessageExponentMustBeBetween() As String
            Get
                Return ResourceManager.GetString("MessageExponentMustBeBetween", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The high price is not a valid number..
        '''</summary>
        Friend ReadOnly Property MessageHighPriceNotValid() As String
            Get
                Return ResourceManager.GetString("MessageHighPriceNotValid", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The low price is not a valid number..
        '''</summary>
        Friend ReadOnly Property MessageLowPriceNotValid() As String
            Get
                Return ResourceManager.GetString("MessageLowPriceNotValid", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No common sans-serif font was found. Another installed font will be used..
        '''</summary>
        Friend ReadOnly Property MessageNoCommonSansSerifFont() As String
            Get
                Return ResourceManager.GetString("MessageNoCommonSansSerifFont", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This exercise has no editor..
        '''</summary>
        Friend ReadOnly Property MessageNoEditor() As String
            Get
                Return ResourceManager.GetString("MessageNoEditor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are no items to save..
        '''</summary>
        Friend ReadOnly Property MessageNoItemsToSave() As String
            Get
                Return ResourceManager.GetString("MessageNoItemsToSave", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Not a valid number..
        '''</summary>
        Friend ReadOnly Property MessageNotValidNumber() As String
            Get
                Return ResourceManager.GetString("MessageNotValidNumber", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The number cannot be greater than.
        '''</summary>
        Friend ReadOnly Property MessageNumberCannotBeGreaterThan() As String
            Get
                Return ResourceManager.GetString("MessageNumberCannotBeGreaterThan", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The picture cannot be opened..
        '''</summary>
        Friend ReadOnly Property MessagePictureCannotBeOpened() As String
            Get
                Return ResourceManager.GetString("MessagePictureCannotBeOpened", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No printer is available..
        '''</summary>
        Friend ReadOnly Property MessagePrinterNotAvailable() As String
            Get
                Return ResourceManager.GetString("MessagePrinterNotAvailable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to An error occurred while printing..
        '''</summary>
        Friend ReadOnly Property MessagePrintError() As String
            Get
                Return ResourceManager.GetString("MessagePrintError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to save the changes to the collection?.
        '''</summary>
        Friend ReadOnly Property MessageSaveChangesToCollection() As String
            Get
                Return ResourceManager.GetString("MessageSaveChangesToCollection", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to save the changes to the file?.
        '''</summary>
        Friend ReadOnly Property MessageSaveChangesToFile() As String
            Get
                Return ResourceManager.GetString("MessageSaveChangesToFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Select at least one item..
        '''</summary>
        Friend ReadOnly Property MessageSelectAtLeastOneItem() As String
            Get
                Return ResourceManager.GetString("MessageSelectAtLeastOneItem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to The custom text collection file ".
        '''</summary>
        Friend ReadOnly Property MessageTheCustomTextCollectionFile1() As String
            Get
                Return ResourceManager.GetString("MessageTheCustomTextCollectionFile1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to " cannot be read..
        '''</summary>
        Friend ReadOnly Property MessageTheCustomTextCollectionFile2() As String
            Get
                Return ResourceManager.GetString("MessageTheCustomTextCollectionFile2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Modifying this generated file will probably render it invalid..
        '''</summary>
        Friend ReadOnly Property MessageXMLWarning() As String
            Get
                Return ResourceManager.GetString("MessageXMLWarning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Invalid character. Only digits and the decimal separator are allowed..
        '''</summary>
        Friend ReadOnly Property MesssageInvalidCharacter() As String
            Get
                Return ResourceManager.GetString("MesssageInvalidCharacter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property multiplication() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("multiplication", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property NewDoc64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewDoc64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property numberwords() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("numberwords", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 0.
        '''</summary>
        Friend ReadOnly Property NumericValue0() As String
            Get
                Return ResourceManager.GetString("NumericValue0", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to 1.
        '''</summary>
        Friend ReadOnly Property NumericValue1() As String
            Get
                Return ResourceManager.GetString("NumericValue1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property obelus_division() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("obelus_division", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Open() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Open", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Open16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Open16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Open64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Open64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PagesCollated() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PagesCollated", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PagesUncollated() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PagesUncollated", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Paste() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Paste", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Paste16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Paste16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PasteItem16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PasteItem16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Preview() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Preview", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Print161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Print161", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrintAllPages() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrintAllPages", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrintCustomRange() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrintCustomRange", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Printer2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Printer2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrinterDefault() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrinterDefault", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrintEvenPages() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrintEvenPages", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PrintOddPages() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PrintOddPages", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Random() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Random", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Refresh32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Save() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Save161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save161", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Save_As() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save_As", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Save_As16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save_As16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SaveOptions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SaveOptions", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property slash_division() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("slash_division", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Sort_A_to_Z() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Sort_A_to_Z", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Spell_Check() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Spell_Check", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Spell_Check16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Spell_Check16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star6", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star7", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Star8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Star8", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Subtraction() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Subtraction", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Symbol_Insert() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Symbol_Insert", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to +.
        '''</summary>
        Friend ReadOnly Property SymbolAddition() As String
            Get
                Return ResourceManager.GetString("SymbolAddition", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ¢.
        '''</summary>
        Friend ReadOnly Property SymbolCurrencyCent() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyCent", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to $.
        '''</summary>
        Friend ReadOnly Property SymbolCurrencyDollar() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyDollar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to €.
        '''</summary>
        Friend ReadOnly Property SymbolCurrencyEuro() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyEuro", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to £.
        '''</summary>
        Friend ReadOnly Property SymbolCurrencyPound() As String
            Get
                Return ResourceManager.GetString("SymbolCurrencyPound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to =.
        '''</summary>
        Friend ReadOnly Property SymbolEquivalent() As String
            Get
                Return ResourceManager.GetString("SymbolEquivalent", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ×.
        '''</summary>
        Friend ReadOnly Property SymbolMultiplication() As String
            Get
                Return ResourceManager.GetString("SymbolMultiplication", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ·.
        '''</summary>
        Friend ReadOnly Property SymbolMultiplicationDot() As String
            Get
                Return ResourceManager.GetString("SymbolMultiplicationDot", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to #.
        '''</summary>
        Friend ReadOnly Property SymbolNumber() As String
            Get
                Return ResourceManager.GetString("SymbolNumber", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to of.
        '''</summary>
        Friend ReadOnly Property SymbolOf() As String
            Get
                Return ResourceManager.GetString("SymbolOf", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to %.
        '''</summary>
        Friend ReadOnly Property SymbolPercent() As String
            Get
                Return ResourceManager.GetString("SymbolPercent", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ?.
        '''</summary>
        Friend ReadOnly Property SymbolQuestionMark() As String
            Get
                Return ResourceManager.GetString("SymbolQuestionMark", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Friend ReadOnly Property SymbolSubtraction() As String
            Get
                Return ResourceManager.GetString("SymbolSubtraction", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Table_Delete_Row() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Table_Delete_Row", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Table_Insert_Row_Above() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Table_Insert_Row_Above", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Company Email: support@zallalor.com.
        '''</summary>
        Friend ReadOnly Property TextCompanyEmail() As String
            Get
                Return ResourceManager.GetString("TextCompanyEmail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Company Website: http://www.zallalor.com.
        '''</summary>
        Friend ReadOnly Property TextCompanyWebsite() As String
            Get
                Return ResourceManager.GetString("TextCompanyWebsite", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Thesaurus() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Thesaurus", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Thesaurus16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Thesaurus16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property tick_red_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tick_red_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AM.
        '''</summary>
        Friend ReadOnly Property TimeAm() As String
            Get
                Return ResourceManager.GetString("TimeAm", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to PM.
        '''</summary>
        Friend ReadOnly Property TimePm() As String
            Get
                Return ResourceManager.GetString("TimePm", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property update64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("update64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property video64b() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("video64b", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property View() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("View", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Warning() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Warning", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property web64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("web64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
