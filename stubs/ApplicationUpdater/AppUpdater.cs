// Stand-in for the maker's update and client-key service client, which can't be had here: Start finds no
// update server and returns.
using System;

namespace ApplicationUpdater
{
    public class AppUpdater : IDisposable
    {
        public string Url { get; set; }
        public long ClientId { get; set; }
        public string ClientSecret { get; set; }
        public bool ForceUpdate { get; set; }
        public Version DbVersion { get; set; }

        public void Start()
        {
        }

        public void Dispose()
        {
        }
    }
}
