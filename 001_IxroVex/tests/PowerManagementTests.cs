/*
 * Checks that PowerManagement raises PowerTransitionEvent once for each newline-ended name written
 * to the path given in COREDLL_POWER, in order, and that it raises nothing after Dispose.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Text;
using System.Threading;
using IxroVex.Power;
using Xunit;

public class PowerManagementTests
{
  [Fact]
  public void RaisesEachLineWrittenToThePipeUntilDisposed()
  {
    // A fresh name per run keeps runs apart; the variable is set before PowerManagement is created
    // and cleared in finally, so no other test sees it.
    string pipe = Path.Combine(Path.GetTempPath(), "coredll-power-" + Guid.NewGuid().ToString("N"));
    Environment.SetEnvironmentVariable("COREDLL_POWER", pipe);
    try
    {
      // Events may arrive on another thread, so a blocking collection lets the test wait for them.
      var names = new BlockingCollection<string>();
      var power = new PowerManagement();
      power.PowerTransitionEvent += (sender, e) => names.Add(e.Name);
      // Opened read-write, as the stand-in does, so writing never waits for a reader.
      using (var writer = new FileStream(pipe, FileMode.Open, FileAccess.ReadWrite))
      {
        Write(writer, "suspend\nresuming\n");
        // Each TryTake waits up to five seconds for the next raised name.
        Assert.True(names.TryTake(out string first, 5000));
        Assert.True(names.TryTake(out string second, 5000));
        Assert.Equal(new[] { "suspend", "resuming" }, new[] { first, second });

        power.Dispose();
        Write(writer, "on\n");
        // After Dispose, no name arrives within a second for the newly written line.
        Assert.False(names.TryTake(out _, 1000));
      }
    }
    finally
    {
      Environment.SetEnvironmentVariable("COREDLL_POWER", null);
      File.Delete(pipe);
    }
  }

  private static void Write(Stream stream, string text)
  {
    byte[] bytes = Encoding.ASCII.GetBytes(text);
    stream.Write(bytes, 0, bytes.Length);
    stream.Flush();
  }
}
