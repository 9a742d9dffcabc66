/*
 * Drives the join key grid against a schema read back from a temporary SDF store. MakeData builds
 * two feature classes through MakeClass. Grid puts a three-row grid on a shown form, with Parcels
 * as its only primary class and Owners as its secondary class. The tests then pick list entries by
 * their display text through Pick and Items. The first test checks which attributes each row
 * offers and the pairs the grid reports; the second assigns saved pairs directly and checks that a
 * later row is still filled.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Gis.GeoSpatialPlatform.UI;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Schema;
using Xunit;

public class JoinGridTests
{
    /// <summary>Parcels and Owners in an SDF file of the feature data stand-in, read back by describe-schema.</summary>
    static FeatureSchema MakeData()
    {
        // A new GUID-based name on each call means every call creates a new store instead of
        // meeting a file left on disk.
        string file = Path.Combine(Path.GetTempPath(), "join-" + Guid.NewGuid().ToString("N") + ".sdf");
        IConnection conn = FeatureAccessManager.GetConnectionManager().CreateConnection("OSGeo.SDF.3.6");
        var create = (ICreateDataStore)conn.CreateCommand(CommandType.CommandType_CreateDataStore);
        create.DataStoreProperties.SetProperty("File", file);
        // The store is created from the data store properties first; only then is the same
        // connection pointed at the file and opened.
        create.Execute();
        conn.ConnectionString = "File=" + file;
        conn.Open();
        var schema = new FeatureSchema("Land", "");
        schema.Classes.Add(MakeClass("Parcels", "ID", ("Name", DataType.DataType_String), ("Area", DataType.DataType_Double)));
        schema.Classes.Add(MakeClass("Owners", "OwnerID", ("Name", DataType.DataType_String), ("Parcel", DataType.DataType_Int32)));
        var apply = (IApplySchema)conn.CreateCommand(CommandType.CommandType_ApplySchema);
        apply.FeatureSchema = schema;
        apply.Execute();
        // Index 0 takes the first schema the provider describes, so the grid receives the classes
        // as the store gave them back rather than the objects built above.
        var result = ((IDescribeSchema)conn.CreateCommand(CommandType.CommandType_DescribeSchema)).Execute()[0];
        conn.Close();
        // The described schema is still used after the connection is closed and the file deleted,
        // so the grid works from class definitions alone, without a live connection.
        File.Delete(file);
        return result;
    }

    /// <summary>
    /// Gives a class an Int32 identity property first, then the listed data properties in order,
    /// then a geometry property named Geometry. For Parcels this is ID, Name, Area, Geometry; the
    /// grid's first list is an empty entry followed by the first three of these.
    /// </summary>
    static ClassDefinition MakeClass(string name, string id, params (string, DataType)[] props)
    {
        var c = new FeatureClass(name, "");
        var key = new DataPropertyDefinition(id, "") { DataType = DataType.DataType_Int32 };
        c.Properties.Add(key);
        // The same object goes into Properties and IdentityProperties, so the identity property is
        // one of the class's own properties.
        c.IdentityProperties.Add(key);
        foreach (var (n, t) in props) c.Properties.Add(new DataPropertyDefinition(n, "") { DataType = t });
        c.Properties.Add(new GeometricPropertyDefinition("Geometry", ""));
        return c;
    }

    /// <summary>
    /// Each entry's ToString is the text shown, so the leading empty entry comes back as "".
    /// </summary>
    static string[] Items(ComboBox box) { return box.Items.Cast<object>().Select(o => o.ToString()).ToArray(); }

    /// <summary>
    /// Setting SelectedIndex raises the box's selection change the way a user pick does; text that
    /// is not in the list gives index -1, which clears the selection.
    /// </summary>
    static void Pick(ComboBox box, string text) { box.SelectedIndex = Array.IndexOf(Items(box), text); }

    /// <summary>A grid of three rows on the shown form, joining the data's Parcels to its Owners.</summary>
    static JoinSecondaryKeyComboBoxGrid Grid(Form form)
    {
        var schema = MakeData();
        var grid = new JoinSecondaryKeyComboBoxGrid { Width = 300 };
        form.Controls.Add(grid);
        // The grid is on a shown form before its rows are set and before the classes are assigned
        // in that order.
        form.Show();
        grid.RowCount = 3;
        var primary = new ClassDefinitionDictionary();
        primary.Add("Parcels", schema.Classes["Parcels"]);
        grid.PrimaryClasses = primary;
        grid.SecondaryClass = schema.Classes["Owners"];
        return grid;
    }

    [Fact]
    public void PickingKeysOffersComparableAttributesAndGivesThePairs()
    {
        using (var form = new Form())
        {
            var grid = Grid(form);
            grid.Reset();

            // Geometry is not offered; ID, Name and Area follow the empty entry in schema order.
            Assert.Equal(new[] { "", "ID", "Name", "Area" }, Items(grid.GetRow(0).ComboBoxPrimary));
            // Item 1 is ID, the identity property of Parcels, so it is flagged as primary.
            Assert.True(((ComboBoxAttributeItem)grid.GetRow(0).ComboBoxPrimary.Items[1]).IsPrimary);

            Pick(grid.GetRow(0).ComboBoxPrimary, "ID");
            // With ID (Int32) picked, only the Int32 attributes of Owners are offered, so OwnerID
            // and Parcel appear and the String Name does not.
            Assert.Equal(new[] { "", "OwnerID", "Parcel" }, Items(grid.GetRow(0).ComboBoxSecondary));
            Pick(grid.GetRow(0).ComboBoxSecondary, "Parcel");

            // The next row offers the primary attributes not yet used; a same-named secondary is picked for it.
            Assert.Equal(new[] { "", "Name", "Area" }, Items(grid.GetRow(1).ComboBoxPrimary));
            Pick(grid.GetRow(1).ComboBoxPrimary, "Name");
            // Nothing was picked on the secondary side; Name was chosen by the grid because it
            // matches the primary's name.
            Assert.Equal("Name", grid.GetRow(1).ComboBoxSecondary.SelectedItem.ToString());

            // Pairs come back in row order, each as a {primary, secondary} string array; the
            // untouched third row adds no pair, so there are two.
            var pairs = grid.SelectedAttributesPairs;
            Assert.Equal(2, pairs.Count);
            Assert.Equal(new[] { "ID", "Parcel" }, (string[])pairs[0]);
            Assert.Equal(new[] { "Name", "Name" }, (string[])pairs[1]);
        }
    }

    // Saved pairs whose first secondary attribute the class no longer has: the later pairs are still shown.
    [Fact]
    public void SavedPairsWithAMissingSecondaryStillFillTheLaterRows()
    {
        using (var form = new Form())
        {
            var grid = Grid(form);
            // Owners has no Owner attribute, so the first pair cannot be matched, yet row 1 must
            // still get Name.
            grid.SelectedAttributesPairs = new System.Collections.ArrayList { new[] { "ID", "Owner" }, new[] { "Name", "Name" } };
            Assert.Equal("Name", grid.GetRow(1).ComboBoxSecondary.SelectedItem.ToString());
        }
    }
}
