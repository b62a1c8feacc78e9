/*
 * Ties a connection name to a sequence of licensed hosts, each one a string and integer pair.
 */
using System;
using System.Collections.Generic;

namespace EvteTo.MP.RestBase.Model.Inventory
{
    public class EvteToWhiteList
    {
        public string ConnectionName { get; set; }
        public IEnumerable<Tuple<string, int>> LicensedHosts { get; set; }
    }
}
