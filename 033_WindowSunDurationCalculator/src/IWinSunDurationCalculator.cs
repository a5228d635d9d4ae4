namespace WindowSunDurationCalculator
{
  using System.Runtime.InteropServices;
  using TAS3D;

  /// <summary>What the host calls on the calculator's COM class.</summary>
  [ComVisible(true)]
  public interface IWinSunDurationCalculator
  {
    void Launch(T3DDocument doc);
    void LaunchStandalone(T3DDocument doc);
  }
}
