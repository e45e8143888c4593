// C# twin of stubs/Com/Marshal.vb for the C# page 013, which releases the KundenInfo4.KIServer stand-in (a plain
// .NET class, on which the framework's ReleaseComObject throws): releasing a stand-in leaves no reference (0); a real
// COM object is handed on to the framework's Marshal. Linked as source so that it is preferred over mscorlib's type.
namespace System.Runtime.InteropServices
{
    public static class Marshal
    {
        private static readonly Type s_Framework = typeof(object).Assembly.GetType("System.Runtime.InteropServices.Marshal");

        public static int ReleaseComObject(object o)
        {
            if (o == null) throw new NullReferenceException();
            if (!o.GetType().IsCOMObject) return 0;
            return (int)s_Framework.GetMethod("ReleaseComObject").Invoke(null, new object[] { o });
        }
    }
}
