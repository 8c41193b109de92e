// Stand-in for FreeSql's global helpers: FreeUtil.NewMongodbId() and the JsonMap extension's UseJsonMap().
using System;
using System.Diagnostics;
using System.Threading;

public static class FreeUtil
{
    static int _counter = new Random().Next();
    static readonly byte[] _machine = Guid.NewGuid().ToByteArray();

    /// <summary>A Guid ordered by creation time: 4 bytes of seconds, 3 machine bytes, 2 process bytes, 3 counter bytes, 4 zero bytes.</summary>
    public static Guid NewMongodbId()
    {
        var b = new byte[16];
        uint seconds = (uint)(DateTime.UtcNow - new DateTime(1970, 1, 1)).TotalSeconds;
        int pid = Process.GetCurrentProcess().Id;
        int n = Interlocked.Increment(ref _counter);
        b[0] = (byte)(seconds >> 24); b[1] = (byte)(seconds >> 16); b[2] = (byte)(seconds >> 8); b[3] = (byte)seconds;
        b[4] = _machine[0]; b[5] = _machine[1]; b[6] = _machine[2];
        b[7] = (byte)(pid >> 8); b[8] = (byte)pid;
        b[9] = (byte)(n >> 16); b[10] = (byte)(n >> 8); b[11] = (byte)n;
        return new Guid(b);
    }
}

public static class FreeSqlJsonMapCoreExtensions
{
    /// <summary>Properties marked [JsonMap] are stored as JSON text from now on.</summary>
    public static void UseJsonMap(this IFreeSql fsql) => ((FreeSql.DbContext)fsql).JsonMap = true;
}
