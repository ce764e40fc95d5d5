/*
 * Shows one image at a time from a list of file paths, with next and previous buttons and a button
 * that opens the current file. SetImages keeps only the paths that exist on disk and builds two
 * parallel lists, paths and image sources, both indexed by the shared currentIndex. The click
 * handlers move currentIndex one step and keep the enabled state of the buttons in line with the
 * ends of the list. Every method catches and drops its exceptions.
 */
namespace FacebookInfoBot.GUI
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;

    /// <summary>
    /// Interaction logic for ImageViewer.xaml
    /// </summary>
    public partial class ImageViewer : UserControl
    {
        /// <summary>
        /// Position in both lists at once. Once images are set, it stays between 0 and Count-1.
        /// </summary>
        private int currentIndex;

        private List<ImageSource> _Images { get; set; }

        /// <summary>
        /// Parallel to _Images: entry i is the file path shown as the link for image i.
        /// </summary>
        private List<string> imagesPath;
        public ImageViewer()
        {
            InitializeComponent();
        }

        public void SetImages(List<String> images)
        {
            try
            {
                // Both lists are rebuilt on every call, and the viewer starts again at the first
                // image.
                currentIndex = 0;
                imagesPath = new List<string>();
                _Images = new List<ImageSource>();

                // A path that is missing on disk adds to neither list, so the two lists stay
                // aligned. For example, three paths with the second one missing give two images at
                // indexes 0 and 1.
                foreach (var item in images)
                {
                    if (File.Exists(item))
                    {
                        imagesPath.Add(item);
                        _Images.Add(new ImageSourceConverter().ConvertFromString(item) as ImageSource);
                    }
                }
                
                // With no usable file, the controls keep whatever they showed before.
                if (_Images.Count > 0)
                {
                    this.Dispatcher.Invoke(() =>
                    {
                        btnHyperlink.Content = imagesPath[currentIndex];
                        image.Source = _Images[currentIndex];
                        // Next is enabled only when a second image exists, and Prev starts
                        // disabled because the index is 0.
                        btnNext.IsEnabled = _Images.Count > 1;
                        btnPrev.IsEnabled = false;
                    });
                }
           
            }
            catch (Exception)
            {
              
            }
        }

        private void btnNext_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (currentIndex == _Images.Count - 1)
                {
                    return;
                }

                currentIndex++;
                this.Dispatcher.Invoke(() =>
                {
                    btnHyperlink.Content = imagesPath[currentIndex];
                    image.Source = _Images[currentIndex];
                    // For example, with 3 images, stepping from index 1 to 2 disables Next, and
                    // Prev stays enabled.
                    if (currentIndex == _Images.Count - 1)
                    {
                        btnNext.IsEnabled = false;
                    }
                    if (currentIndex > 0)
                    {
                        btnPrev.IsEnabled = true;
                    }
                });

            }
            catch (Exception)
            {
            }

        }



        private void btnPrev_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (currentIndex == 0)
                {
                    return;
                }

                currentIndex--;
                this.Dispatcher.Invoke(() =>
                {
                    btnHyperlink.Content = imagesPath[currentIndex];
                    image.Source = _Images[currentIndex];
                    // After stepping back there is always an image after the current one, so Next
                    // is enabled again.
                    btnNext.IsEnabled = true;
                    if (currentIndex == 0)
                    {
                        btnPrev.IsEnabled = false;
                    }
                });

            }
            catch (Exception)
            {
            }

        }


        private void btnHyperlink_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.Dispatcher.Invoke(() =>
                {
                    // Process.Start on the file path asks the shell to open the file with its
                    // associated program. A failure propagates out of Invoke and is dropped by the
                    // catch.
                    Process.Start(btnHyperlink.Content as string);
                });

            }
            catch (Exception)
            {
            }

        }
    }
}
