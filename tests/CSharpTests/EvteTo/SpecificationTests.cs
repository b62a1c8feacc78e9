/*
 * Checks the property filter and traversal specs built by PropertyFilterSpecifications: merging of
 * production paths per type, caching of the discovery spec, and custom filters and traversals. It
 * also checks that every traversal name referenced in the full traversal resolves to a spec in the
 * same list.
 */
using System.Linq;
using VimApi_51;
using EvteTo.MP.RestBase.Client.Specifications;
using Xunit;

namespace EvteTo.Tests.Client
{
    public class SpecificationTests
    {
        [Fact]
        public void Production_specs_merge_the_paths_of_each_type()
        {
            var all = PropertyFilterSpecifications.GetAllProductionPropertyFilterSpec();
            // Item1 lists the type names in the same order as the specs of Item2.
            Assert.Equal(all.Item1, all.Item2.Select(x => x.type));
            // No type appears twice, so the paths of each type are merged into one spec.
            Assert.Equal(all.Item1.Distinct(), all.Item1);
            Assert.Equal(new[] { "name", "parent", "datastore", "hostFolder", "overallStatus" }, all.Item2.Single(x => x.type == "Datacenter").pathSet);
            Assert.Contains("config.hyperThread.active", all.Item2.Single(x => x.type == "HostSystem").pathSet);
            // Assert.Same shows the discovery spec is built once and the same instance is
            // returned.
            Assert.Same(PropertyFilterSpecifications.GetDiscoveryPropertyFilterSpec(), PropertyFilterSpecifications.GetDiscoveryPropertyFilterSpec());
            Assert.Equal(9, PropertyFilterSpecifications.GetAllPropertyFilterSpec().Count());
        }

        [Fact]
        public void Custom_filters_and_traversals_are_built_as_asked()
        {
            var folder = new ManagedObjectReference { type = "Folder", Value = "group-s1" };
            var traversal = PropertyFilterSpecifications.GetDataStoreFolderTraversalSpec();
            // The traversal refers to itself by name, so it recurses through nested folders.
            Assert.Equal(traversal.name, traversal.selectSet.Single().name);

            var filter = PropertyFilterSpecifications.GetCustomPropertyFilter("Datastore", new[] { "name" }, folder, traversal).Single();
            // Named paths are asked for, so all is false.
            Assert.False(filter.propSet.Single().all);
            Assert.Same(folder, filter.objectSet.Single().obj);
            Assert.Same(traversal, filter.objectSet.Single().selectSet.Single());
            // Without a traversal, the object spec has no selectSet at all.
            Assert.Null(PropertyFilterSpecifications.GetCustomPropertyFilter("Datastore", new[] { "name" }, folder).Single().objectSet.Single().selectSet);

            var nested = PropertyFilterSpecifications.GetCustomTraversalSpec("Datacenter", "dcToDs", "datastoreFolder", "dcToDs", traversal);
            // The nested spec's own name comes first, then the passed traversal.
            Assert.Equal(new[] { "dcToDs", traversal.name }, nested.selectSet.Select(x => x.name));
        }

        [Fact]
        public void Full_traversal_names_resolve_to_its_specs()
        {
            var specs = PropertyFilterSpecifications.BuildFullTraversal();
            var names = specs.Select(x => x.name).ToList();
            Assert.Equal(11, names.Distinct().Count());
            // Every name referenced in a selectSet must match a spec in the list.
            foreach (var reference in specs.OfType<TraversalSpec>().Where(x => x.selectSet != null).SelectMany(x => x.selectSet))
                Assert.Contains(reference.name, names);
        }
    }
}
