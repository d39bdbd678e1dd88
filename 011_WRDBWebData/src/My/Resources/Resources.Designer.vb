Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("WRDB.WebData.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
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
        '''  Looks up a localized string similar to ABW;ARUBA
        '''AFG;AFGHANISTAN
        '''AGO;ANGOLA
        '''AIA;ANGUILLA
        '''AIR;AIRGLOW
        '''ALA;ALAND ISLANDS
        '''ALB;ALBANIA
        '''AND;ANDORRA
        '''ANS;ANTARCTICA
        '''ANT;ANTIGUA AND BARBUDA
        '''ANU;ANTARCTIC US BUOY
        '''ARE;UNITED ARAB EMIRATES
        '''ARG;ARGENTINA
        '''ARM;ARMENIA
        '''ASM;AMERICAN SAMOA
        '''ATA;BOUVET ISLAND
        '''ATF;FRENCH SOUTHERN TERRITORIES - D.R.
        '''ATG;ANTIGUA AND BARBUDA
        '''ATN;ANTARCTIC PORTABLE STATION
        '''ATS;ANTARCTIC SURFACE
        '''AUS;AUSTRALIA
        '''AUT;AUSTRIA
        '''AZE;AZERBAIJAN
        '''BDP;BALLOON DRIFTING PROFILER
        '''BDV;BALLOON DROPWINDSONDE
        '''BDW;BALLOON DROPWINDSONDE
        '''BEL;BELGIUM
        '''BEN;BENIN
        '''BER;BERMUDA
        '''BFA;BURKINA FASO
        '''BGD;BANGLADESH
        '''BGR;BULGARIA
        '''BHR;BAHRAIN
        '''BHS;BAHAMAS
        '''BIH;BOSNIA AND HERZEGOVINA
        '''BLR;BELARUS
        '''BLZ;BELIZE
        '''BMU;BERMUDA
        '''BNS;BALLOON MESSAGE
        '''BOL;BOLIVIA
        '''BOT;BOTSWANA
        '''BSR;BLE [Rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property CountryCodes() As String
            Get
                Return ResourceManager.GetString("CountryCodes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to AL;ALABAMA
        '''AK;ALASKA
        '''AZ;ARIZONA
        '''AR;ARKANSAS
        '''AS;AMERICAN SAMOA
        '''CA;CALIFORNIA
        '''CO;COLORADO
        '''CT;CONNECTICUT
        '''DE;DELAWARE
        '''DC;DISTRICT OF COLUMBIA
        '''FL;FLORIDA
        '''GA;GEORGIA
        '''GU;GUAM
        '''HI;HAWAII
        '''ID;IDAHO
        '''IL;ILLINOIS
        '''IN;INDIANA
        '''IA;IOWA
        '''KS;KANSAS
        '''KY;KENTUCKY
        '''LA;LOUISIANA
        '''ME;MAINE
        '''MD;MARYLAND
        '''MA;MASSACHUSETTS
        '''MI;MICHIGAN
        '''MN;MINNESOTA
        '''MS;MISSISSIPPI
        '''MO;MISSOURI
        '''MT;MONTANA
        '''NE;NEBRASKA
        '''NV;NEVADA
        '''NH;NEW HAMPSHIRE
        '''NJ;NEW JERSEY
        '''NM;NEW MEXICO
        '''NY;NEW YORK
        '''NC;NORTH CAROLINA
        '''ND;NORTH DAKOTA
        '''MP;NO [Rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property StateCodes() As String
            Get
                Return ResourceManager.GetString("StateCodes", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
