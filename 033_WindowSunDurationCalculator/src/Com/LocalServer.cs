/*
 * Lets this program act as an out-of-process COM server. Register points the class's LocalServer32
 * key at this executable for the current user only, and Unregister deletes the class's whole CLSID
 * key. RegisterClass hands COM a factory for each class but keeps it suspended. Run then releases
 * all the factories together and blocks until the shared object count falls to zero, after which
 * it revokes them. RegisterClass must therefore be called before Run. LockServer changes the same
 * count that BumpComCount and ReduceComCount do.
 */
namespace WindowSunDurationCalculator.Com
{
  using System;
  using System.Collections.Generic;
  using System.Runtime.InteropServices;
  using System.Threading;
  using Microsoft.Win32;

  /// <summary>
  /// The out-of-process COM server: registration of the class under the user's Classes key,
  /// the class factories handed to COM with -Embedding, and the count of live objects that keeps
  /// the server running.
  /// </summary>
  public class LocalServer
  {
    /// <summary>
    /// Lazy creates the single instance on the first read of Instance, and its default mode does
    /// this thread-safely.
    /// </summary>
    private static readonly Lazy<LocalServer> _instance = new Lazy<LocalServer>(() => new LocalServer());
    /// <summary>
    /// One count shared by all factories, changed only through Interlocked so that COM threads can
    /// update it concurrently.
    /// </summary>
    private static int _comCount;
    /// <summary>
    /// A manual-reset event stays signalled once set, and nothing here resets it, so any later Run
    /// returns at once.
    /// </summary>
    private static readonly ManualResetEvent _noObjects = new ManualResetEvent(false);
    private readonly List<int> _cookies = new List<int>();

    public static LocalServer Instance => _instance.Value;

    /// <summary>True until the wizard window closes.</summary>
    public static bool KeepAlive { get; set; } = true;

    public static void BumpComCount()
    {
      Interlocked.Increment(ref _comCount);
    }

    public static void ReduceComCount()
    {
      // Decrement returns the new value, so going from 1 to 0 signals Run. Testing with <= rather
      // than == also signals if the count has gone below zero.
      if (Interlocked.Decrement(ref _comCount) <= 0) _noObjects.Set();
    }

    public static void Register(Guid clsid, string exePath, string tlbPath)
    {
      // The type library (tlbPath) is not registered: that needs oleaut32's RegisterTypeLib.
      using (var key = Registry.CurrentUser.CreateSubKey(@"Software\Classes\CLSID\" + clsid.ToString("B") + @"\LocalServer32"))
        key.SetValue("", "\"" + exePath + "\"");
    }

    public static void Unregister(Guid clsid, string tlbPath)
    {
      // Passing false means no exception is thrown when the key is already gone.
      Registry.CurrentUser.DeleteSubKeyTree(@"Software\Classes\CLSID\" + clsid.ToString("B"), false);
    }

    public void RegisterClass<T>(Guid clsid) where T : new()
    {
      int cookie;
      // REGCLS_SUSPENDED keeps each factory hidden until CoResumeClassObjects, so clients never
      // see only some of the classes. MULTIPLEUSE lets this one process serve every creation. A
      // failing HRESULT becomes an exception.
      Marshal.ThrowExceptionForHR(CoRegisterClassObject(ref clsid, new ClassFactory<T>(), CLSCTX_LOCAL_SERVER, REGCLS_MULTIPLEUSE | REGCLS_SUSPENDED, out cookie));
      _cookies.Add(cookie);
    }

    /// <summary>Lets COM create the registered classes, and returns once the last object is gone.</summary>
    public void Run()
    {
      Marshal.ThrowExceptionForHR(CoResumeClassObjects());
      // Blocks the calling thread until ReduceComCount brings the count to zero or below.
      _noObjects.WaitOne();
      foreach (int cookie in _cookies) CoRevokeClassObject(cookie);
    }

    private const int CLSCTX_LOCAL_SERVER = 4;
    private const int REGCLS_MULTIPLEUSE = 1;
    private const int REGCLS_SUSPENDED = 4;

    [DllImport("ole32.dll")]
    private static extern int CoRegisterClassObject(ref Guid rclsid, [MarshalAs(UnmanagedType.IUnknown)] object pUnk, int dwClsContext, int flags, out int lpdwRegister);

    [DllImport("ole32.dll")]
    private static extern int CoResumeClassObjects();

    [DllImport("ole32.dll")]
    private static extern int CoRevokeClassObject(int dwRegister);

    /// <summary>
    /// This is the standard IClassFactory IID. PreserveSig hands HRESULTs back to COM as return
    /// values instead of turning them into exceptions.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("00000001-0000-0000-C000-000000000046")]
    private interface IClassFactory
    {
      [PreserveSig]
      int CreateInstance(IntPtr pUnkOuter, ref Guid riid, out IntPtr ppvObject);
      [PreserveSig]
      int LockServer(bool fLock);
    }

    private class ClassFactory<T> : IClassFactory where T : new()
    {
      public int CreateInstance(IntPtr pUnkOuter, ref Guid riid, out IntPtr ppvObject)
      {
        ppvObject = IntPtr.Zero;
        if (pUnkOuter != IntPtr.Zero) return unchecked((int)0x80040110); // CLASS_E_NOAGGREGATION
        // Each call builds a new T. QueryInterface adds the caller's own reference, or returns
        // E_NOINTERFACE with a zero pointer. Releasing the temporary IUnknown then leaves the
        // caller holding the only reference.
        IntPtr unknown = Marshal.GetIUnknownForObject(new T());
        try { return Marshal.QueryInterface(unknown, ref riid, out ppvObject); }
        finally { Marshal.Release(unknown); }
      }

      public int LockServer(bool fLock)
      {
        // A client's lock counts like a live object, so Run keeps waiting while the lock is held.
        if (fLock) BumpComCount(); else ReduceComCount();
        return 0;
      }
    }
  }
}
