/*
 * Lays a library tree over the plot tables. Groups and plots are listed by their FID_PARENT_GROUP,
 * and a template is told apart from a plot by its flag. Library, Root and Children build new
 * objects on every read, so the tree always reflects the database, and groups compare equal by
 * connection and row id rather than by reference. The Execute and CopyRow helpers run
 * parameterised SQL. Template instantiation uses them to copy a template's row and map rows, and
 * map setters use them to write columns before reloading their feature.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Color = System.Drawing.Color;
using ColorTranslator = System.Drawing.ColorTranslator;
using System.Linq;
using Renritor.Data;
using Renritor.Graphic;
using Renritor.Plot.Data.Model;

namespace Renritor.Plot.Data
{
    /// <summary>
    /// The plot library of a connection. Groups are the rows of PLT_PLOT_GROUP (NAME, FID_PARENT_GROUP: the group
    /// holding it, none for the root; IS_TEMPLATE_GROUP non-zero for a group of templates); a plot's or template's
    /// group is PLT_PLOT's FID_PARENT_GROUP, a template has IS_TEMPLATE non-zero, a plot made from one names it in
    /// FID_TEMPLATE. The scales to choose from are PLT_SCALE_DEF's (IDENTIFIER, NUMERATOR, DENOMINATOR). A table or
    /// column the database lacks counts as empty.
    /// </summary>
    public sealed partial class PlotConnection
    {
        internal const string GroupTable = "PLT_PLOT_GROUP";
        internal const string ScaleTable = "PLT_SCALE_DEF";

        /// <summary>
        /// Set by the factory when it finds an open document that uses this connection; null
        /// otherwise.
        /// </summary>
        public Renritor.Forms.Document Document { get; internal set; }

        public bool Valid
        {
            // Queries the database's table list again on every read.
            get { return PlotConnectionFactory.Instance.HasPlotDataModel(Connection); }
        }

        public IPlotLibrary Library
        {
            get { return new PlotLibrary(this); }
        }

        public ICollection<IPlotScaleDef> ScaleDefinitions
        {
            get
            {
                List<IPlotScaleDef> scales = new List<IPlotScaleDef>();
                // A database without the scale table yields an empty list.
                if (!new DBTable(Connection, ScaleTable).Exists())
                    return scales;
                using (IDbCommand command = Connection.TBSysConnection.CreateCommand("SELECT IDENTIFIER, NUMERATOR, DENOMINATOR FROM PLT_SCALE_DEF ORDER BY ID"))
                using (IDataReader reader = command.ExecuteReader())
                {
                    // A NULL identifier becomes an empty string.
                    while (reader.Read())
                        scales.Add(new PlotScaleDef(reader.IsDBNull(0) ? string.Empty : reader.GetString(0),
                            new Scale(ScaleNumber(reader, 1), ScaleNumber(reader, 2))));
                }
                return scales;
            }
        }

        /// <summary>A scale row's numerator or denominator; 0 (no valid scale, so the row is not offered) for none or a
        /// value that is no number, which the row keeps as its text (such as '' or '412,30').</summary>
        private static double ScaleNumber(IDataRecord row, int i)
        {
            // A NULL or a value stored as text gives 0, and any other value is converted to a
            // double; a denominator kept as the text '412,30' therefore becomes 0.
            object value = Renritor.Data.Attribute.Read(row, i);
            return value is DBNull || value is string ? 0 : Convert.ToDouble(value);
        }

        public IPlotDisplayModelInfo CreatePlotDisplayModelInfoInstance()
        {
            return new PlotDisplayModelInfo();
        }

        /// <summary>The plot or template of the row, in the group (found from the row where null).</summary>
        internal Plot CreatePlot(Feature feature, IPlotLibraryGroup group)
        {
            // A missing or zero IS_TEMPLATE makes a plain library plot.
            double template = Number(feature, "IS_TEMPLATE");
            if (!double.IsNaN(template) && 0 != template)
                return new PlotTemplate(this, feature, group);
            return new LibraryPlot(this, feature, group);
        }

        /// <summary>The group of the id; the root for none or an unknown one.</summary>
        internal IPlotLibraryGroup FindGroup(double groupFid)
        {
            // Returns the root when there is no id, no group table, or no row with that id.
            PlotLibraryGroup root = new PlotGroup(this, null, null);
            if (double.IsNaN(groupFid) || !new DBTable(Connection, GroupTable).Exists())
                return root;
            Feature feature = Connection.GetFeature(GroupTable, (long)groupFid);
            if (null == feature)
                return root;
            // Resolves the parent first, recursively, so the returned group carries its whole
            // chain of parents up to the root.
            return NewGroup(feature, FindGroup(Number(feature, "FID_PARENT_GROUP")));
        }

        internal PlotLibraryGroup NewGroup(Feature feature, IPlotLibraryItem parent)
        {
            // A missing or zero IS_TEMPLATE_GROUP makes a plain plot group.
            double template = Number(feature, "IS_TEMPLATE_GROUP");
            if (!double.IsNaN(template) && 0 != template)
                return new TemplateGroup(this, feature, parent);
            return new PlotGroup(this, feature, parent);
        }

        /// <summary>The rows of the table whose FID_PARENT_GROUP is the group's (none for the root).</summary>
        internal List<Feature> ReadGroupRows(string table, long? groupFid)
        {
            // A missing table yields an empty list.
            List<Feature> rows = new List<Feature>();
            if (!new DBTable(Connection, table).Exists())
                return rows;
            // A table without FID_PARENT_GROUP puts all its rows under the root, so any real group
            // gets nothing from it.
            bool grouped = null != new DBTable(Connection, table).Attributes["FID_PARENT_GROUP"];
            if (!grouped && groupFid.HasValue)
                return rows;
            // For group 7 the filter is "FID_PARENT_GROUP = @group" with @group set to 7; for the
            // root it is "IS NULL"; for an ungrouped table there is no filter at all.
            string sql = "SELECT ID FROM \"" + table + "\"" + (grouped ? (groupFid.HasValue ? " WHERE FID_PARENT_GROUP = @group" : " WHERE FID_PARENT_GROUP IS NULL") : string.Empty) + " ORDER BY ID";
            List<long> ids = new List<long>();
            // The @group parameter is passed even when the statement does not use it.
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand(sql, "@group", groupFid.HasValue ? groupFid.Value : DBNull.Value))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                    ids.Add(Convert.ToInt64(reader.GetValue(0)));
            }
            // The ids are collected first and the features loaded only after the reader is
            // disposed.
            foreach (long id in ids)
                rows.Add(Connection.GetFeature(table, id));
            return rows;
        }

        /// <summary>Runs the statement with its parameters (name, value, ...); the number of rows changed.</summary>
        internal int Execute(string sql, params object[] parameters)
        {
            // Parameters come in name-then-value pairs. A last unpaired element is skipped by the
            // loop bound, and a null value is sent as DBNull.
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand(sql))
            {
                for (int i = 0; i + 1 < parameters.Length; i += 2)
                {
                    IDbDataParameter parameter = command.CreateParameter();
                    parameter.ParameterName = (string)parameters[i];
                    parameter.Value = parameters[i + 1] ?? DBNull.Value;
                    command.Parameters.Add(parameter);
                }
                return command.ExecuteNonQuery();
            }
        }

        /// <summary>Copies the row of the table (all columns but ID; the column named gets the value given); the new row's ID.</summary>
        internal long CopyRow(string table, long fid, string setColumn, object setValue)
        {
            // Lists the table's columns except ID, whose new value SQLite assigns, and except
            // setColumn, which is appended at the end with @value as its source.
            List<string> columns = new DBTable(Connection, table).Attributes.Select(a => a.Name)
                .Where(c => !string.Equals(c, "ID", StringComparison.OrdinalIgnoreCase) && !string.Equals(c, setColumn, StringComparison.OrdinalIgnoreCase)).ToList();
            // The column names come from the database itself; the values are parameters.
            string names = string.Join(", ", columns.Select(c => "\"" + c.Replace("\"", "\"\"") + "\""));
            // For PLT_PLOT with columns PLOT_NAME and SCALE and setColumn PLOT_NAME, the statement
            // is INSERT INTO "PLT_PLOT" ("SCALE", "PLOT_NAME") SELECT "SCALE", @value FROM
            // "PLT_PLOT" WHERE ID = @fid.
            string target = null == setColumn ? names : names + ", \"" + setColumn + "\"";
            string source = null == setColumn ? names : names + ", @value";
            Execute("INSERT INTO \"" + table + "\" (" + target + ") SELECT " + source + " FROM \"" + table + "\" WHERE ID = @fid", "@value", setValue, "@fid", fid);
            // last_insert_rowid returns the row id of the latest insert on this database
            // connection, which is the copy just made.
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand("SELECT last_insert_rowid()"))
                return Convert.ToInt64(command.ExecuteScalar());
        }
    }

    internal sealed class PlotScaleDef : IPlotScaleDef
    {
        public PlotScaleDef(string identifier, Scale scale)
        {
            Identifier = identifier;
            Scale = scale;
        }

        public string Identifier { get; private set; }

        public Scale Scale { get; private set; }
    }

    internal sealed class PlotLibrary : IPlotLibrary
    {
        private readonly PlotConnection connection;

        public PlotLibrary(PlotConnection connection)
        {
            this.connection = connection;
        }

        /// <summary>
        /// The root has no row and is always a plot group, never a template group.
        /// </summary>
        public IPlotGroup Root
        {
            get { return new PlotGroup(connection, null, null); }
        }
    }

    /// <summary>A group of the library (the root has no row): its groups first, then its plots and templates, each by id.</summary>
    internal abstract class PlotLibraryGroup : IPlotLibraryGroup
    {
        private readonly PlotConnection connection;

        protected PlotLibraryGroup(PlotConnection connection, Feature feature, IPlotLibraryItem parent)
        {
            this.connection = connection;
            Feature = feature;
            Parent = parent;
        }

        public Feature Feature { get; private set; }

        public IPlotConnection Connection { get { return connection; } }

        /// <summary>
        /// The root has no row, so its name is empty.
        /// </summary>
        public string Name { get { return null == Feature ? string.Empty : PlotConnection.Text(Feature, "NAME"); } }

        public IPlotLibraryItem Parent { get; private set; }

        /// <summary>
        /// Reads the database on every access: groups come first, then plots and templates, each
        /// sorted by id.
        /// </summary>
        public ICollection<IPlotLibraryItem> Children
        {
            get
            {
                long? fid = null == Feature ? (long?)null : Feature.FID;
                List<IPlotLibraryItem> children = new List<IPlotLibraryItem>();
                foreach (Feature group in connection.ReadGroupRows(PlotConnection.GroupTable, fid))
                    children.Add(connection.NewGroup(group, this));
                foreach (Feature plot in connection.ReadGroupRows(PlotConnection.PlotTable, fid))
                    children.Add(connection.CreatePlot(plot, this));
                return children;
            }
        }

        public bool ContainsPlotBase(string name)
        {
            // Compares names ignoring case, against plots and templates alike.
            return Children.OfType<IPlotBase>().Any(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        public override bool Equals(object obj)
        {
            PlotLibraryGroup other = obj as PlotLibraryGroup;
            // Two roots are equal when they share a connection, and two groups with rows are equal
            // when they share a connection and FID. GetHashCode matches this by giving 0 for the
            // root and the FID's hash otherwise.
            return null != other && other.connection == connection && (null == Feature ? null == other.Feature : null != other.Feature && other.Feature.FID == Feature.FID);
        }

        public override int GetHashCode()
        {
            return null == Feature ? 0 : Feature.FID.GetHashCode();
        }
    }

    /// <summary>A group of plots (the root is one).</summary>
    internal sealed class PlotGroup : PlotLibraryGroup, IPlotGroup
    {
        public PlotGroup(PlotConnection connection, Feature feature, IPlotLibraryItem parent)
            : base(connection, feature, parent)
        {
        }
    }

    /// <summary>A group of plot templates.</summary>
    internal sealed class TemplateGroup : PlotLibraryGroup, IPlotTemplateGroup
    {
        public TemplateGroup(PlotConnection connection, Feature feature, IPlotLibraryItem parent)
            : base(connection, feature, parent)
        {
        }
    }

    /// <summary>A plot of the library.</summary>
    internal sealed class LibraryPlot : Plot, IPlot
    {
        public LibraryPlot(PlotConnection connection, Feature feature, IPlotLibraryGroup group)
            : base(connection, feature, group)
        {
        }

        /// <summary>
        /// Null when FID_TEMPLATE is missing, or when the row it names is gone or is not a
        /// template.
        /// </summary>
        public IPlotTemplate PlotTemplate
        {
            get
            {
                double template = PlotConnection.Number(Feature, "FID_TEMPLATE");
                return double.IsNaN(template) ? null : ((PlotConnection)Connection).GetPlot((long)template) as IPlotTemplate;
            }
        }

        public IPlotMap GetMap(long drawIndex)
        {
            // Null when no map has that draw index.
            return Maps.FirstOrDefault(m => m.DrawIndex == drawIndex);
        }
    }

    /// <summary>A plot template of the library.</summary>
    internal sealed class PlotTemplate : Plot, IPlotTemplate
    {
        public PlotTemplate(PlotConnection connection, Feature feature, IPlotLibraryGroup group)
            : base(connection, feature, group)
        {
        }

        /// <summary>
        /// Copies the template's row (named, in the group, no template, naming this one) and each of its maps' rows
        /// (for the new plot). No name, or one the group already holds, is refused.
        /// </summary>
        public IPlot Instantiate(string name, IPlotGroup group)
        {
            // The checks run before anything is written, so a refused name leaves the database
            // unchanged. A name made only of whitespace is refused, and the uniqueness check
            // ignores case.
            if (null == group)
                throw new ArgumentNullException("group");
            if (string.IsNullOrEmpty(name) || string.IsNullOrEmpty(name.Trim()))
                throw new ArgumentException("A plot needs a name.", "name");
            if (group.ContainsPlotBase(name))
                throw new ArgumentException(string.Format("The group already holds a plot named '{0}'.", name), "name");
            PlotConnection connection = (PlotConnection)Connection;
            // The copy starts out as a template (IS_TEMPLATE copied) in the template's own group,
            // until the UPDATE below sets IS_TEMPLATE to 0 and moves it; a root group, which has
            // no row, becomes NULL.
            long plotFid = connection.CopyRow(PlotConnection.PlotTable, Feature.FID, "PLOT_NAME", name);
            connection.Execute("UPDATE PLT_PLOT SET IS_TEMPLATE = 0, FID_PARENT_GROUP = @group WHERE ID = @fid",
                "@group", null == group.Feature ? null : (object)group.Feature.FID, "@fid", plotFid);
            // The link back to the template is only written when the table has a FID_TEMPLATE
            // column.
            if (null != new DBTable(connection.Connection, PlotConnection.PlotTable).Attributes["FID_TEMPLATE"])
                connection.Execute("UPDATE PLT_PLOT SET FID_TEMPLATE = @template WHERE ID = @fid", "@template", Feature.FID, "@fid", plotFid);
            // Copies the maps this template loaded when it was built or last refreshed, pointing
            // each copy at the new plot.
            foreach (IPlotMap map in Maps)
                connection.CopyRow(PlotConnection.PlotMapTable, map.Feature.FID, "FID_PARENT_PLOT", plotFid);
            // The row is read back after the updates, so IS_TEMPLATE is now 0, CreatePlot returns
            // a LibraryPlot, and the cast to IPlot holds.
            return (IPlot)connection.CreatePlot(connection.Connection.GetFeature(PlotConnection.PlotTable, plotFid), group);
        }
    }

    internal partial class Plot
    {
        /// <summary>
        /// The group the plot was created in; when none was given, it is filled in on first read of
        /// Parent.
        /// </summary>
        private IPlotLibraryItem parent;

        public Plot(PlotConnection connection, Feature feature, IPlotLibraryGroup group)
            : this(connection, feature)
        {
            parent = group;
        }

        public IPlotLibraryItem Parent
        {
            // Looked up once from FID_PARENT_GROUP and then cached; an unknown or missing group
            // gives the root.
            get { return parent ?? (parent = ((PlotConnection)Connection).FindGroup(PlotConnection.Number(Feature, "FID_PARENT_GROUP"))); }
        }

        public ICollection<IPlotLibraryItem> Children
        {
            // Plots have no children; each read returns a new empty list.
            get { return new List<IPlotLibraryItem>(); }
        }

        public Point InsertionPoint
        {
            get
            {
                double x = PlotConnection.Number(Feature, "INSERT_X"), y = PlotConnection.Number(Feature, "INSERT_Y");
                // A missing coordinate counts as 0.
                return new Point(double.IsNaN(x) ? 0 : x, double.IsNaN(y) ? 0 : y);
            }
        }

        /// <summary>The paper (PAPER_WIDTH x PAPER_HEIGHT, the longer side across when landscape) at the insertion point; else the box round the maps' places.</summary>
        public Polygon PaperCover
        {
            get
            {
                // A missing, zero or negative paper size falls back to the box round the maps'
                // paper rectangles; that box is not moved to the insertion point, and it is null
                // when no map has a rectangle.
                IPlotInfo info = PlotInfo;
                double width = info.PaperWidth, height = info.PaperHeight;
                Point origin = InsertionPoint;
                if (double.IsNaN(width + height) || width <= 0 || height <= 0)
                {
                    BoundingCube box = null;
                    foreach (IPlotMap map in Maps)
                    {
                        if (null == map.PlotCapture)
                            continue;
                        if (null == box)
                            box = new BoundingCube();
                        box.UpdateBounds(map.PlotCapture.Bounds);
                    }
                    return null == box ? null : Rectangle(box.MinX, box.MinY, box.MaxX, box.MaxY);
                }
                // Swaps the sides whenever the landscape flag disagrees with the stored shape. A
                // paper of 210 x 297 marked landscape becomes 297 x 210, and one of 420 x 297 not
                // marked landscape becomes 297 x 420.
                if (info.IsLandscape != width > height)
                {
                    double swap = width;
                    width = height;
                    height = swap;
                }
                return Rectangle(origin.X, origin.Y, origin.X + width, origin.Y + height);
            }
        }

        internal static Polygon Rectangle(double xMin, double yMin, double xMax, double yMax)
        {
            // GeomUtils returns a closed ring of five points that starts at (xMin, yMin).
            return Renritor.Tools.GeomUtils.BuildPolygon(new Point(xMin, yMin), xMax - xMin, yMax - yMin);
        }
    }

    internal sealed partial class PlotMap
    {
        private IPlotDisplayModelInfo displayModel;

        public IPlotDisplayModelInfo DisplayModel
        {
            get { return displayModel; }
            // Writes both columns, which are set to NULL for a null value, and then reloads the
            // row. The getter therefore returns what was read back from the database, not the
            // object that was assigned.
            set
            {
                Plots().Execute("UPDATE PLT_PLOT_MAP SET DISPLAYMODEL = @model, DISPLAYMODEL_MAP = @map WHERE ID = @fid",
                    "@model", null == value ? null : value.DisplayModel, "@map", null == value ? null : value.DisplayModelMap, "@fid", Feature.FID);
                Reload();
            }
        }

        /// <summary>
        /// A null point stores NULL in both coordinates, a NaN orientation stores NULL, and an
        /// undefined scale stores NULL; a defined scale stores its normalised denominator. Only
        /// this map's feature is reloaded, not the parent's list of maps.
        /// </summary>
        public void ResetCapture(Point worldPoint, double orientation, Scale scale)
        {
            Plots().Execute("UPDATE PLT_PLOT_MAP SET WORLD_X = @x, WORLD_Y = @y, ORIENTATION = @orientation, SCALE = @scale WHERE ID = @fid",
                "@x", null == worldPoint ? null : (object)worldPoint.X, "@y", null == worldPoint ? null : (object)worldPoint.Y,
                "@orientation", double.IsNaN(orientation) ? null : (object)orientation,
                "@scale", scale.IsDefined ? (object)scale.NormalizedDenominator : null, "@fid", Feature.FID);
            Reload();
        }

        /// <summary>BACKGROUND_COLOR as an HTML colour (#RRGGBB or a name); white where none is set.</summary>
        public Color BackgroundColor
        {
            get
            {
                string color = PlotConnection.Text(Feature, "BACKGROUND_COLOR");
                // An unset or empty BACKGROUND_COLOR gives white; any other text is parsed by
                // ColorTranslator.FromHtml.
                return string.IsNullOrEmpty(color) ? Color.White : ColorTranslator.FromHtml(color);
            }
        }

        /// <summary>BACKGROUND_OPAQUE non-zero; null where not set.</summary>
        public bool? IsBackgroundOpaque
        {
            get
            {
                double opaque = PlotConnection.Number(Feature, "BACKGROUND_OPAQUE");
                // Null when the column is unset, and otherwise true for any non-zero value.
                return double.IsNaN(opaque) ? (bool?)null : 0 != opaque;
            }
        }

        /// <summary>
        /// The map's connection is the parent plot's, so this cast holds for maps built by Plot.
        /// </summary>
        private PlotConnection Plots()
        {
            return (PlotConnection)Parent.Connection;
        }

        private void Reload()
        {
            // Keeps the old feature when the row can no longer be read, and rebuilds the display
            // model from whichever feature is kept.
            Feature = Plots().Connection.GetFeature(PlotConnection.PlotMapTable, Feature.FID) ?? Feature;
            displayModel = new PlotDisplayModelInfo(Feature);
        }
    }
}
