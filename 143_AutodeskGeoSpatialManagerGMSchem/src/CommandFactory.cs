/*
 * Maps a command name to a new Command over the given item, matching the name without regard to
 * case. Each call builds a fresh command object. A name it doesn't know produces null, so callers
 * must check the result before executing it.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class CommandFactory
    {
        public static Command CreateCommand(IGWS gws, Item item, string name)
        {
            // Lowering the name makes "Delete", "DELETE" and "delete" all reach the same case; a
            // null name throws here.
            name = name.ToLower();

            switch (name)
            {
                case "fakenew":
                    {
                        Command newCommand = new FakeNewCommand(item);
                        return newCommand;
                    }
                case "new":
                    {
                        Command newCommand = new NewCommand(item);
                        return newCommand;
                    }
                case "edit":
                    {
                        Command editCommand = new EditCommand(item);
                        return editCommand;
                    }
                case "delete":
                    {
                         // Only delete and connect need the gws reference; all the other commands
                         // are built from the item alone.
                         Command deleteCommand = new DeleteCommand(gws, item);

                        return deleteCommand;
                    }
                case "connect":
                    {
                        Command connectCommand = new ConnectCommand(gws, item);
                        return connectCommand;
                    }
                case "importxmi":
                     {
                         Command IPxmiCommand = new ImportXMICommand(item);

                         return IPxmiCommand;
                     }
                case "importxml":
                     {
                         Command IPxmlCommand = new ImportXMLCommand(item);

                         return IPxmlCommand;
                     }
                case "exportxml":
                     {
                         Command IPxmlCommand = new ExportXMLCommand(item);

                         return IPxmlCommand;
                     }
                // Any other name, including one with a typo, returns null rather than throwing,
                // and a caller that calls Execute on the result without checking gets a
                // NullReferenceException.
                default:
                    {
                        return null;
                    }
            }
        }
    }
}
