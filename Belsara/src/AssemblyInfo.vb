Imports System.Reflection
Imports System.Runtime.InteropServices

' アセンブリに関する情報は以下の属性セットをとおして制御されます。アセンブリに関連付けられている
' 情報を変更するには、これらの属性値を変更してください。

' アセンブリ属性の値を確認します

' ComVisible を false に設定すると、その型はこのアセンブリ内で COM コンポーネントから 
' 参照不可能になります。COM からこのアセンブリ内の型にアクセスする場合は、その型の
' ComVisible 属性を true に設定してください。
<Assembly: ComVisible(False)>

' このプロジェクトが COM に公開される場合、次の GUID が typelib の ID になります
<Assembly: Guid("ce4a63a0-0e10-4ed2-9b24-0c0b0f9d1caf")>

' バージョン情報は下の 4 つの値で構成されています:
'
'      メジャー バージョン
'      マイナー バージョン
'      ビルド番号
'      Revision
'

'ビルドバージョン情報
<Assembly: AssemblyVersion("3.0.0.33")>
<Assembly: AssemblyFileVersion("3.0.0.33")>

' The program's tests (tests/Belsara.ProgramTests) drive Root and the main window directly.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Belsara.ProgramTests")>
