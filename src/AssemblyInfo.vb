' Default styles of the library's lookless controls (the Wizard) are in Themes/Generic.xaml.
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
