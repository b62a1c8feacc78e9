/*
 * Wraps a script's typed output together with a call id, an object id and an output type label.
 */
using System;

namespace EvteTo.MP.RestBase.Model
{
    public class ScriptOutputData<T> where T : class
    {
        public Guid CallId { get; set; }
        public string ObjectId { get; set; }
        public string OutputType { get; set; }
        public T Output { get; set; }
    }
}
