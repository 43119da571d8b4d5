/*
 * Declares one async generic method taking a URL, a reference-type payload and a cancellation
 * token, yielding an int.
 */
using System.Threading.Tasks;
using System.Threading;

namespace BarcodePrinter.Interfaces
{
    public interface IRepository
    {
        Task<int> PushDataAsync<T>(string url, T data, CancellationToken ctx) where T : class;
    }
}
