/*
 * Orders the schemas of a FeatureSchemaCollection by their mutual dependencies and returns a list
 * of collection indexes. Schemas are split by element state into unchanged, deleted and other
 * groups. For the deleted and other groups a dependency graph is built, and strongly connected
 * components are found by DFSTraverse followed by ReverseDFSTraverse. Components with more than
 * one member (mutual cycles) are kept apart from single schemas. The other singles are put into
 * depth-first post-order so each comes after the schemas it depends on, while deleted singles are
 * reversed so each comes before them. Traversal state lives in fields of the one shared instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// SchemaDependencyResolver usings digraph to describle the dependencies between feature schemas.
    /// </summary>
    internal class SchemaDependencyResolver
    {
        #region  private members
        //DFS Sequence
        private int[] _dfsSequence;

        // If the node has been accessed, the value is true. if not , the value is false.
        private bool[] _visited;

        /// <summary>
        /// Created on the first call to Instance and reused afterwards, so all callers share the
        /// traversal fields and sorts must not run concurrently.
        /// </summary>
        private static SchemaDependencyResolver _resolver;

        //The Index number of DFS Sequence
        private int _count = -1;
        #endregion

        private SchemaDependencyResolver()
        {
        }

        /// <summary>
        /// Singleton&Factory for DependencyResolver construction
        /// </summary>
        /// <returns></returns>
        public static SchemaDependencyResolver Instance()
        {
            if (_resolver == null)
            {
                _resolver = new SchemaDependencyResolver();
            }
            return _resolver;
        }
 
        /// <summary>
        /// The output holds unchanged schemas in collection order, then deleted singles with
        /// dependents first, deleted cycle groups, the other singles with dependencies first, and
        /// finally the other cycle groups; every index appears exactly once.
        /// </summary>
        public List<int> Sort(FeatureSchemaCollection collection)
        {
            List<int> allUnmodifiedSchemas = new List<int>();
            List<int> schemaNeedResort = new List<int>();
            List<int> newSchemas = new List<int>();
            for (int i = 0; i < collection.Count; i++)
            {
                // The state goes through SchemaElementStateExHelper.resetUsed before comparison.
                // Deleted goes to newSchemas, Unchanged keeps collection order, and any other
                // state needs sorting.
                switch (SchemaElementStateExHelper.resetUsed(collection[i].ElementState))
                { 
                    case SchemaElementState.SchemaElementState_Deleted:
                        newSchemas.Add(i);
                        continue;
                    case SchemaElementState.SchemaElementState_Unchanged:
                        allUnmodifiedSchemas.Add(i);
                        continue;
                    default:
                        schemaNeedResort.Add(i);
                        continue;
                }                
            }

            List< FeatureSchema> subCollection = new List<FeatureSchema>();

            foreach (int i in schemaNeedResort)
            {
                subCollection.Add(collection[i]);
            }

            List<int> modifiedSorted = new List<int>();
            List<int> UnmodifiedSorted = new List<int>();
            List<int> modifiedSortedLink = new List<int>();
            List<int> newSchemasSorted = new List<int>();
            if (schemaNeedResort.Count > 0)
            {
                // Indexes in each component refer to subCollection and are mapped back through
                // schemaNeedResort. A component with more than one member is a dependency cycle,
                // while single schemas go to UnmodifiedSorted.
                List<List<int>> outputLists = ReverseDFSTraverse(subCollection);
                foreach (List<int> list in outputLists)
                {
                    if (list.Count > 1)
                    {
                        foreach (int i in list)
                        {
                            modifiedSorted.Add(schemaNeedResort[i]);
                        }
                    }
                    else
                    {
                        UnmodifiedSorted.Add(schemaNeedResort[list[0]]);
                    }
                }

                List<FeatureSchema> sortedSubColleciton = new List<FeatureSchema>();
                foreach (int i in UnmodifiedSorted)
                { 
                    sortedSubColleciton.Add(collection[i]);
                }

                if (UnmodifiedSorted.Count > 0)
                {
                    // The graph is rebuilt over singles only, so edges to cycle members are
                    // ignored. Example: if A extends a class of B and B has an object property
                    // pointing to a class of C, the edges are A→B and B→C. DFS from A finishes C,
                    // then B, then A, so modifiedSortedLink is C, B, A.
                    List<List<int>> lists2 = DFSTraverse(BuildSchemadependencies(sortedSubColleciton));
                    foreach (List<int> iList in lists2)
                    {
                        foreach (int i in iList)
                        {
                            modifiedSortedLink.Add(UnmodifiedSorted[i]);
                        }
                    }                
                }
            }

            List<int> newSchemasSortedCycleDependent = new List<int>();
            List<int> newShemaSortedLink = new List<int>();

            if (newSchemas.Count>0)
            {
                List <FeatureSchema> subCollection2 = new List<FeatureSchema>();

                foreach (int i in newSchemas)
                {
                    subCollection2.Add(collection[i]);
                }

                if (newSchemas.Count > 0)
                {
                    // Same component split as for the other group, with indexes mapped through
                    // newSchemas: cycle groups go to newSchemasSorted and singles to
                    // newSchemasSortedCycleDependent.
                    List<List<int>> outputLists = ReverseDFSTraverse(subCollection2);
                    foreach (List<int> list in outputLists)
                    {
                        if (list.Count > 1)
                        {
                            foreach (int i in list)                            
                            {
                                newSchemasSorted.Add(newSchemas[i]);
                            }
                        }
                        else
                        {                            
                            newSchemasSortedCycleDependent.Add(newSchemas[list[0]]);
                        }
                    }


                     List<FeatureSchema> sortedSubColleciton = new List<FeatureSchema>();
                    foreach (int i in newSchemasSortedCycleDependent)
                    {
                        sortedSubColleciton.Add(collection[i]);
                    }

                    if (newSchemasSortedCycleDependent.Count > 0)
                    {
                        // Reversed post-order places each schema ahead of every schema it depends on,
                        // and the trees are appended from last to first.
                        List<List<int>> lists2 = DFSTraverse(BuildSchemadependencies(sortedSubColleciton));
                        // With the same A, B, C chain among deleted schemas, the post-order C, B,
                        // A is read backwards to give A, B, C.
                        for (int i1 = lists2.Count - 1; i1 >= 0; i1--)
                            {
                                for (int i2 = lists2[i1].Count - 1; i2 >= 0; i2--)
                                {
                                    newShemaSortedLink.Add(newSchemasSortedCycleDependent[lists2[i1][i2]]);
                                }
                            }       
                    }
                }
            }

            List<int> output = new List<int>();
            output.AddRange(allUnmodifiedSchemas);
            output.AddRange(newShemaSortedLink);
            output.AddRange(newSchemasSorted);
            output.AddRange(modifiedSortedLink);
            output.AddRange(modifiedSorted);
            return output;
        }

        /// <summary>
        /// Traverse the graph using DFS
        /// </summary>
        /// <param name="graph"></param>
        /// <returns> the resut of the DFS</returns>
        private List<List<int>> DFSTraverse( bool[,] graph)
        {
            List<List<int>> outList = new List<List<int>>();
            // Resetting the counter and both arrays lets the shared fields serve a new graph. Each
            // still unvisited vertex starts a new tree, and each tree's list is in post-order.
            _count = -1;
            _visited = new bool[graph.GetLength(0)];
            _dfsSequence = new int[graph.GetLength(0)];
            for (int i = 0; i < graph.GetLength(0); i++)
            {
                if (false == _visited[i])
                {
                    List<int> list = new List<int>();
                    DFS(graph, i, ref list);
                    outList.Add(list);
                }
            }
            return outList;
        }

        /// <summary>
        /// Traverse the graph using DFS
        /// </summary>
        /// <param name="graph"></param>
        /// <returns> the resut of the DFS</returns>
        private List<List<int>> DPSTraverse( bool[,] graph)
        {
            List<List<int>> outList = new List<List<int>>();
            // Same reset and tree loop as DFSTraverse, but DPS collects the vertices in pre-order.
            _count = -1;
            _visited = new bool[graph.GetLength(0)];
            _dfsSequence = new int[graph.GetLength(0)];
            for (int i = 0; i < graph.GetLength(0); i++)
            {
                if (false == _visited[i])
                {
                    List<int> list = new List<int>();
                    DPS(graph, i, ref list);
                    outList.Add(list);
                }
            }
            return outList;
        }

         //Recursive function for DPS whthin a tree. 
        private void DPS(bool[,] graph, int v, ref List <int> collection)
        {
            _visited[v] = true;
            // Adds each vertex before its unvisited neighbours, while still recording its finish
            // position in _dfsSequence.
            collection.Add(v);
            List<int> adjVertexes = GetAdjacentVertices(graph, v);
            foreach (int i in adjVertexes)
            {
                if (false == _visited[i])
                {
                    DPS(graph, i, ref collection);
                }
            }  
            _dfsSequence[++_count] = v;
        }        

        //Recursive function for DFS whthin a tree. 
        private void DFS(bool[,] graph, int v,ref List<int> collection)
        {
            _visited[v] = true;            
            List <int> adjVertexes = GetAdjacentVertices(graph, v);
            foreach (int i in adjVertexes)
            {
                if (false == _visited[i])
                {
                    DFS(graph, i, ref collection);
                }
            }
            // Recording the vertex only after all its dependencies finish puts each schema after
            // the ones it depends on, in both _dfsSequence and the tree's list. A vertex reached
            // again through a cycle is skipped because it is already marked.
            _dfsSequence[++_count] = v;
            collection.Add(v);
        }
        
        //Get Adjance vertex 
        private List<int> GetAdjacentVertices(bool[,] graph, int tail)
        {
            List<int> list = new List<int>();
            // Scans row tail, which gives the vertices that schema tail depends on, in index
            // order.
            for (int i = 0; i < graph.GetLength(1); i++)
            {
                if (true == graph[tail, i])
                {
                    list.Add(i);
                }
            }
            return list;
        }

        /// <summary>
        /// Builds the dependency matrix for the list, so component indexes refer to positions in
        /// that list.
        /// </summary>
        private List<List<int>> ReverseDFSTraverse(List<FeatureSchema> collection)
        {
            bool[,] requirements = BuildSchemadependencies(collection);
            return ReverseDFSTraverse(requirements);
        }
         /// <summary>
         /// Traverse the graph using ReverseDFS
         /// </summary>
         /// <param name="graph"></param>
         /// <returns> the resut of the ReverseDFS</returns>
        public List<List<int>> ReverseDFSTraverse(bool[,] graph)
        {
            List<List<int>> outList = new List<List<int>>();
            // This pass must run first, because it fills _dfsSequence, which the loop below reads
            // from the last finished vertex back. Following edges backwards from each unvisited
            // vertex in that order yields one strongly connected component per list; for two
            // schemas that each use a class of the other, a single list holds both.
            DFSTraverse(graph);
            _visited = new bool[graph.GetLength(0)];
            for (int i = graph.GetLength(0) - 1; i >= 0; i--)
            {
                if (false == _visited[_dfsSequence[i]])
                {
                    List<int> list = new List<int>();
                    ReverseDFS(graph, _dfsSequence[i], ref list);
                    outList.Add(list);
                }
            }
            return outList;
        }

        //The Internal recursive funtion for DFS
        private void ReverseDFS(bool[,] graph, int v, ref List<int> collection)
        {
            _visited[v] = true;
            collection.Add(v);
            // Each vertex was added before its neighbours, and the walk follows edges backwards,
            // to the schemas that depend on v.
            List<int> adjVertexes = GetReverseAdjacentVertices(graph, v);
            foreach (int i in adjVertexes)
            {
                if (false == _visited[i])
                {
                    ReverseDFS(graph, i, ref collection);
                }
            }
        }
        //get reverse adjacet vertices
        private List<int> GetReverseAdjacentVertices(bool[,] graph, int head)
        {
            // Scans column head, which gives the vertices that depend on schema head.
            List<int> list = new List<int>();
            for (int i = 0; i < graph.GetLength(0); i++)
            {
                if (true == graph[i, head])
                {
                    list.Add(i);
                }
            }
            return list;
        }
                /// <summary>
        /// Build the schema nodes,dependencies edges.
        /// </summary>
        /// <param name="collection"></param>
        /// <returns> schema dependencies </returns>
        private bool[,] BuildSchemadependencies(List<FeatureSchema> collection)
        {
            
            //Initilize graph using adjacency matrix 
            bool[,] dependencies = new bool[collection.Count, collection.Count];
            // dependencies[j, i] is set when a class of schema j extends a class, or has an object
            // property pointing to a class, whose parent's name equals schema i's name, so an edge
            // j→i means j depends on i. Names are compared case-sensitively with Equals.
            for (int i = 0; i < collection.Count; i++)
            {
                for (int j = 0; j < collection.Count; j++)
                {
                    // Only distinct nodes have dependencies.
                    if (i!=j)
                    {
                        foreach (ClassDefinition classDef in collection[j].Classes)
                        {
                            //Extends relationship dependency check
                            if (null != classDef.BaseClass)
                            {
                                if (classDef.BaseClass.Parent.Name.Equals(collection[i].Name))
                                {
                                   dependencies[j, i] = true;
                                }
                            }
                            
                            //Navigation Dependency checek
                            foreach (PropertyDefinition item in classDef.Properties)
                            {
                                if (item.PropertyType == PropertyType.PropertyType_ObjectProperty)
                                {
                                    ObjectPropertyDefinition navigationProperty = (ObjectPropertyDefinition)item;
                                    // Object properties without a class add no edge.
                                    if (null != navigationProperty.Class)
                                    {
                                        if (navigationProperty.Class.Parent.Name.Equals(collection[i].Name))
                                        {
                                            dependencies[j, i] = true;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return dependencies;
        }
    }
}
