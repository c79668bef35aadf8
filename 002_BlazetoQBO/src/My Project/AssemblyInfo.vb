Imports System.Reflection
Imports System.Runtime.CompilerServices

<Assembly: AssemblyTitle("Blaze to QuickBooks On-Line Connector")>
<Assembly: AssemblyDescription("Posts a shop's daily Blaze sales and purchase orders into QuickBooks Online.")>
<Assembly: AssemblyCompany("BlazetoQBO")>
<Assembly: AssemblyProduct("Blaze to QBO")>
<Assembly: AssemblyCopyright("Copyright © BlazetoQBO")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
<Assembly: InternalsVisibleTo("BlazetoQBO.Tests")>
