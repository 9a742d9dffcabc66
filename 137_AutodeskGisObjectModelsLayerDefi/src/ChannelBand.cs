using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public partial class ChannelBand : LayerDefinitionObject
    {
        #region "Member Variables"
        //default value and _required variables for all optional properties
        //of the  Band    
        private bool _Band_Required = true;        
        /// <summary>
        /// Band is always written because _Band_Required is true, even when it is empty, which
        /// produces an empty Band element.
        /// </summary>
        private string _Band_Default = "";
        private string _Band = "";
        
        //default value and _required variables for all optional properties
        //of the  LowBand    
        private bool _LowBand_Required;        
        /// <summary>
        /// LowBand and HighBand default to 0.0; an exact 0 is omitted from the output, while a
        /// value such as 0.0001 is written.
        /// </summary>
        private double _LowBand_Default;
        private double _LowBand;

        //default value and _required variables for all optional properties
        //of the  HighBand    
        private bool _HighBand_Required;        
        /// <summary>
        /// Omitting HighBand at 0 means a written-out object with LowBand 5 and HighBand 0 reads
        /// back with HighBand 0 again; no ordering between the two is enforced.
        /// </summary>
        private double _HighBand_Default;
        private double _HighBand;

            //default value and _required variables for all optional properties
        //of the  LowChannel    
        private bool _LowChannel_Required;
        /// <summary>
        /// The channel defaults are 0 and 255, so only values other than these appear in the
        /// output. For example, LowChannel 10 with HighChannel 255 writes only LowChannel.
        /// </summary>
        private int _LowChannel_Default = 0;
        private int _LowChannel = 0;

        //default value and _required variables for all optional properties
        //of the  HighChannel
        private bool _HighChannel_Required;
        /// <summary>
        /// 255 is omitted when HighChannel is written, and a missing HighChannel element reads back
        /// as 255.
        /// </summary>
        private int _HighChannel_Default = 255;
        private int _HighChannel = 255;

        //default value and _required variables for all optional properties
        //of the Reserved for third-party extensions.   
        private bool _ExtendedData1_Required;
        private string _ExtendedData1 = "";        
       
        #endregion

        #region "Constructors"
        //No default value constructor
        public ChannelBand()
        {
        }

        //Constructs the complex object from a DOM node
        public ChannelBand(XmlNode node) : base(node) 
        {
            XmlNode currentNode = node.FirstChild;

            while (currentNode != null)
            {
                // Elements that are not present keep their field initializers, so an omitted
                // default reads back as that same default.
                switch (currentNode.Name)
                {
                    //For each property call the associated parse method
                    case "Band" :
                        this.CreateBand(currentNode);
                        break;
                    
                    case "LowBand":
                        this.CreateLowBand(currentNode);
                        break;

                    case "HighBand":
                        this.CreateHighBand(currentNode);
                        break;

                    case "LowChannel":
                        this.CreateLowChannel(currentNode);
                        break;

                    case "HighChannel":
                        this.CreateHighChannel(currentNode);
                        break;

                    case "ExtendedData1" :
                        this.CreateExtendedData1(currentNode);
                        break;
                }

                //when done with the current node, go to the next one
                currentNode = currentNode.NextSibling;
            };
        }
        #endregion

        #region "AddToDom method"
        //Adds the complex object and all of its properites to the parent node
        public override void AddToDom(XmlDocument doc, XmlElement node)    
        {
            //add all of the Properties
            this.AddBandToDom(doc, node, "Band");
            // The numeric bands are written after Band and before the channel limits, in the order
            // the parser accepts.
            this.AddLowBandToDom(doc, node, "LowBand");
            this.AddHighBandToDom(doc, node, "HighBand");
            this.AddLowChannelToDom(doc, node, "LowChannel");
            this.AddHighChannelToDom(doc, node, "HighChannel");
            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");            
        }
        #endregion

        #region "Clone Method"
        //returns a deep copy of the complex type
        public override LayerDefinitionObject Clone()
        {
            //create a temp XML document to write to
            XmlDocument doc = new XmlDocument();

            //create the root element and add it to the XmlDocument
            XmlElement node = doc.CreateElement("ChannelBand","");

            // The root element is attached before the child elements are added to it.
            doc.AppendChild(node);

            //add this object's node to the document
            this.AddToDom(doc,node);

            //return a new instance from this node
            return new ChannelBand(node);
        }
        #endregion

        #region "Band Properties"
        public string Band
        {
            get {return _Band;}
            set 
            {
                this._Band = value;
                this.OnPropertyChanged("Band");                
            }
        }

        //adds Band to the DOM
        private void AddBandToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._Band_Required || this._Band != this._Band_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._Band.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the Band node, and creates an object from it.   
        private void CreateBand(XmlNode node)
        {
           this.Band = node.InnerText;
        }
        #endregion

        #region "LowBand Properties"
        public double LowBand
        {
            get {return _LowBand;}
            set 
            {
                this._LowBand = value;
                this.OnPropertyChanged("LowBand");                
            }
        }

        //adds LowBand to the DOM
        private void AddLowBandToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._LowBand_Required || this._LowBand != this._LowBand_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                //set the value
                node.InnerText = this._LowBand.ToString(System.Globalization.NumberFormatInfo.InvariantInfo);

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the LowBand node, and creates an object from it.   
        private void CreateLowBand(XmlNode node)
        {
            // Invariant culture keeps the decimal separator as '.', so a document written on one
            // locale parses on another; text that is not a number throws a FormatException.
            this.LowBand = Double.Parse(node.InnerText, System.Globalization.NumberFormatInfo.InvariantInfo);
        }
        #endregion

        #region "HighBand Properties"
        public double HighBand
        {
            get {return _HighBand;}
            set 
            {
                this._HighBand = value;
                this.OnPropertyChanged("HighBand");                
            }
        }

        //adds HighBand to the DOM
        private void AddHighBandToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._HighBand_Required || this._HighBand != this._HighBand_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                //set the value
                node.InnerText = this._HighBand.ToString(System.Globalization.NumberFormatInfo.InvariantInfo);

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the HighBand node, and creates an object from it.   
        private void CreateHighBand(XmlNode node)
        {
            // Uses the same invariant parsing as LowBand, so "1.5" reads as one and a half
            // whatever the thread culture is.
            this.HighBand = Double.Parse(node.InnerText, System.Globalization.NumberFormatInfo.InvariantInfo);
        }
        #endregion

         #region "LowChannel Properties"
        public int LowChannel
        {
            get {return _LowChannel;}
            set 
            {
                this._LowChannel = value;
                this.OnPropertyChanged("LowChannel");                
            }
    }

        //adds LowChannel to the DOM
        private void AddLowChannelToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._LowChannel_Required || this._LowChannel != this._LowChannel_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._LowChannel.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the LowChannel node, and creates an object from it.   
        private void CreateLowChannel(XmlNode node)
        {
           // Int32.Parse throws on fractional or out-of-range text such as "12.5" or "3000000000";
           // no clamping to 0–255 is done here.
           this.LowChannel = Int32.Parse(node.InnerText, System.Globalization.NumberFormatInfo.InvariantInfo);
        }
        #endregion


        #region "HighChannel Properties"
        public int HighChannel
        {
            get {return _HighChannel;}
            set 
            {
                this._HighChannel = value;
                this.OnPropertyChanged("HighChannel");                
            }
        }

        //adds HighChannel to the DOM
        private void AddHighChannelToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._HighChannel_Required || this._HighChannel != this._HighChannel_Default)
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerText = this._HighChannel.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the HighChannel node, and creates an object from it.   
        private void CreateHighChannel(XmlNode node)
        {
           // No check is made that HighChannel is at least LowChannel or that either lies within
           // 0–255.
           this.HighChannel = Int32.Parse(node.InnerText, System.Globalization.NumberFormatInfo.InvariantInfo);
        }
        #endregion


        #region "ExtendedData1 Properties"
        public string ExtendedData1
        {
            get {return _ExtendedData1;}
            set 
            {
                this._ExtendedData1 = value;
                this.OnPropertyChanged("ExtendedData1");                
            }
        }

        //adds ExtendedData1 to the DOM
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
         {
             //add the value if required or there is a new value
             if (this._ExtendedData1_Required || this._ExtendedData1 != "")
             {
                 //create a new element to add
                 XmlElement node = doc.CreateElement(name,"");

                 //set the value
                 node.InnerXml = this._ExtendedData1.ToString();

                 //add the node to the parent
                 parent.AppendChild(node);
             }
         }

        //parses the ExtendedData1 node, and creates an object from it.   
        private void CreateExtendedData1(XmlNode node)
        {
           // InnerXml preserves any nested elements in the extension data.
           this.ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
