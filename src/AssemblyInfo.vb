Imports System.Reflection
Imports System.Runtime.InteropServices

' アセンブリに関する一般情報は以下の属性セットをとおして制御されています。
' アセンブリに関連付けられている情報を変更するには、
' これらの属性値を変更してください。

' アセンブリの属性値の確認

<Assembly: AssemblyTitle("")> 
<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("")> 
<Assembly: AssemblyProduct("UchkExt00")> 
<Assembly: AssemblyCopyright("Copyright © Solvimex Electric Machine 2004")> 
<Assembly: AssemblyTrademark("")> 

<Assembly: CLSCompliant(True)> 

'アセンブリが COM に表示される場合、次の GUID はタイプライブラリの ID になります
<Assembly: Guid("21e4d953-454b-44e9-a18a-cd00d605550c")> 

' アセンブリのバージョンを次の 4 つの値で指定します：
'
'      メジャー バージョン
'      マイナー バージョン
'      ビルド番号
'      リビジョン番号
'
' すべての値を指定するか、下に示されているように、'*' を使用してビルドおよびリビジョン番号を
' 既定に設定することができます。

<Assembly: AssemblyVersion("1.0.*")> 

'
' 署名に使用されるキーを制御するために、次の属性を変更してください。キーの作成方法に
' ついては、Microsoft .NET Framework のドキュメントを参照してください。
'
' .NET PrivateKey.snk コードレベル署名プロジェクトを使用します。

<Assembly: AssemblyKeyFileAttribute("PrivateKey.snk")> 
<Assembly: AssemblyDelaySignAttribute(False)> 
