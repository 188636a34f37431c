using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

// Сведения об этой сборке указываются с помощью следующего набора атрибутов.
// Чтобы внести изменение в сведения о сборке, отредактируйте значения этих атрибутов.
[assembly: AssemblyTitle("Torvodex.Reporting.OlapObjectModel")]
[assembly: AssemblyDescription("")]
[assembly: AssemblyConfiguration("")]
[assembly: AssemblyCompany("")]
[assembly: AssemblyProduct("Torvodex.Reporting.OlapObjectModel")]
[assembly: AssemblyCopyright("Copyright ©  2010")]
[assembly: AssemblyTrademark("")]
[assembly: AssemblyCulture("")]

// Параметр ComVisible со значением FALSE делает типы в этой сборке невидимыми 
// для компонентов COM.  Если требуется обратиться к типу в этой сборке через 
// COM, задайте атрибуту ComVisible значение TRUE для этого типа.
[assembly: ComVisible(false)]

// Следующий GUID служит для идентификации библиотеки типов, если этот проект будет видимым для COM
[assembly: Guid("96548126-77b5-4ecc-8bfe-eaa67e0c9694")]

// Сведения о версии сборки состоят из следующих четырех значений:
//
//      Основной номер версии
//      Дополнительный номер версии 
//      Номер построения
//      Редакция
//
[assembly: AssemblyVersion("10.3.1.204")]
[assembly: AssemblyInformationalVersion("10.3.1.204")]
[assembly: AssemblyFileVersion("10.3.1.204")]
