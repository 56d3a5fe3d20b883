// Stands in for the JSON data classes of the Inter framework (Inter.Common, Inter.Common.Extensions):
// small objects that JavaScriptSerializer writes as the answers of the Ajax handlers.
//   h<T>, i<T>, d<T>, JsonData<T>: {"v": value};  j<T1,T2>: {"v": value, "t": text};
//   JsonData<T1,...,T6>: {"a": ..., "b": ..., "c": ..., "d": ..., "e": ..., "f": ...}
namespace Inter.Common
{
    public class h<T>
    {
        public h(T v) { this.v = v; }
        public T v { get; private set; }
    }
}

namespace Inter.Common.Extensions
{
    public class i<T>
    {
        public i(T v) { this.v = v; }
        public T v { get; private set; }
    }

    public class d<T>
    {
        public d(T v) { this.v = v; }
        public T v { get; private set; }
    }

    public class j<T1, T2>
    {
        public j(T1 v, T2 t) { this.v = v; this.t = t; }
        public T1 v { get; private set; }
        public T2 t { get; private set; }
    }

    public class JsonData<T>
    {
        public JsonData(T v) { this.v = v; }
        public T v { get; private set; }
    }

    public class JsonData<T1, T2, T3, T4, T5, T6>
    {
        public JsonData(T1 a, T2 b, T3 c, T4 d, T5 e, T6 f)
        {
            this.a = a; this.b = b; this.c = c; this.d = d; this.e = e; this.f = f;
        }
        public T1 a { get; private set; }
        public T2 b { get; private set; }
        public T3 c { get; private set; }
        public T4 d { get; private set; }
        public T5 e { get; private set; }
        public T6 f { get; private set; }
    }
}
