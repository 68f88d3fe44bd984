Imports System.Media
